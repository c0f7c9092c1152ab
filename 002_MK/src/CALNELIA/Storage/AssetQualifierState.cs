using CALNELIA.Managers;
using System.Xml;

namespace CALNELIA.Storage
{
    /// <summary>
    /// Bundled state for a AssetQualifier for surviving serialization and deserialization.    
    /// </summary>
    public class AssetQualifierState
    {

        #region Initialization

        /// <summary>
        /// Constructs a new state for an asset qualifier.
        /// </summary>
        public AssetQualifierState() { }

        #endregion

        #region State Code

        /// <summary>
        /// Resumes the asset qualifier.
        /// </summary>
        public void Resume() { }
        #endregion

        #region Save and Load Code

        /// <summary>
        /// Saves the asset qualifier state.
        /// </summary>
        public void Save(XmlWriter xmlWriter) { }

        /// <summary>
        /// Loads the asset qualifier state.
        /// </summary>
        public void Load(XmlReader xmlReader) { }

        #endregion
    }
}
