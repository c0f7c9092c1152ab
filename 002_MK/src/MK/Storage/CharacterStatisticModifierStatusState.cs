using System.Linq;
using System.Xml;
using MK.Characters;

namespace MK.Storage
{
    /// <summary>
    /// Holds the saved form of a single character statistic modifier status for save and load.
    /// </summary>
    public class CharacterStatisticModifierStatusState
    {
        public CharacterStatisticModifierStatusState()
        {

        }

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
        /// Read order must match the order Save writes in.
        /// </summary>
        public void Load(XmlReader xmlReader)
        {

        }
    }
}
