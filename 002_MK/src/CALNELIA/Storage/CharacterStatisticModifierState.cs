using System.Xml;
using CALNELIA.Characters;
using CALNELIA.Managers;

namespace CALNELIA.Storage
{
    /// <summary>
    /// Bundle state for a CharacterStatisticModifier for surviving serialization and deserialization.    
    /// </summary>
    public class CharacterStatisticModifierState
    {

        #region Initialization

        /// <summary>
        /// Constructs a new state for a character statistic modifier.
        /// </summary>
        public CharacterStatisticModifierState() { }


        #endregion

        #region State Code

        /// <summary>
        /// Resumes the character statistic modifier.
        /// </summary>
        public void Resume() { }
        #endregion

        #region Save and Load Code

        /// <summary>
        /// Saves the character statistic modifier state.
        /// </summary>
        public void Save(XmlWriter xmlWriter) { }

        /// <summary>
        /// Loads the character statistic modifier state.
        /// </summary>
        public void Load(XmlReader xmlReader) { }

        #endregion
    }
}
