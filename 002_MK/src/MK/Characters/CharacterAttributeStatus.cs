/*
 * Tracks whether a character's attributes hold changes not yet accepted; HasChanges reports the
 * flag and AcceptChange clears it.
 */
using System.Xml;
using System.Xml.Serialization;

namespace MK.Characters
{
    public class CharacterAttributeStatus
    {
        private bool isDirty;
        public const int queueThreshold = 60;
        
        public void AcceptChange()
        {
            isDirty = false;
        }

        public bool HasChanges
        {
            get { return isDirty; }
           
        }

        public void Resume()
        {
        }

        public void Load(XmlReader xmlReader)
        {
        }
    }
}
