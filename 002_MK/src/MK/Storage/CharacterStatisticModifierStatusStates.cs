using System.Linq;
using System.Xml;

namespace MK.Storage
{
    /// <summary>
    /// Collection form of the modifier status state, saved and loaded as a group.
    /// </summary>
    public class CharacterStatisticModifierStatusStates
    {
        /// <summary>
        /// Loads the state information from the supplied object.
        /// </summary>
        /// <remarks>
        /// This method works in conjunction with the SaveState() method. When you save the state
        /// of a session it is stored in this object. 
        /// </remarks>
        public void Resume()
        {
        }

        /// <summary>
        /// Save the active level state items
        /// </summary>
        /// <param name="xmlWriter"></param>
        public void Save(XmlWriter xmlWriter)
        {
        }

        /// <summary>
        /// Must read back in the same order that Save writes.
        /// </summary>
        public void Load(XmlReader xmlReader)
        {
        }
    }
}
