/*
 * Records one change to a character's attribute: the character's id, the item involved, and the
 * value before and after.
 */
using RALLARIO.Common.Define.Content;
using MK.Items;

namespace MK.Characters
{
    public class CharacterAttributeChange
    {
        public int CharacterId;
        public GameItem Usable;
        public int ValueBefore;
        public int ValueAfter;
    }
}
