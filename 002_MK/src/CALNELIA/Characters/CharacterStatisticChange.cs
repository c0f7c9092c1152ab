/*
 * Records one change to a character statistic: the character id, the item used, and the value
 * before and after.
 */
using RALLARIO.Common.Define.Content;
using CALNELIA.Storage;
using CALNELIA.Items;

namespace CALNELIA.Characters
{
	public class CharacterStatisticChange
	{
		public int CharacterId;
		public GameItem Usable;
		public int ValueBefore;
		public int ValueAfter;
	}
}
