using Microsoft.Xna.Framework;
using CALNELIA.Characters;
using CALNELIA.Managers;
using CALNELIA.World;

namespace CALNELIA.Storage
{
    /// <summary>
    /// Bundles state for a SpawnPoint for surviving serialization and deserialization.    
    /// </summary>
    public class SpawnPointState
    {
        #region Properties

        /// <summary>
        /// The tile X position.
        /// </summary>
        private float x;

        /// <summary>
        /// The tile Y position.
        /// </summary>
        private float y;

        #endregion

        #region Initialization

        /// <summary>
        /// Constructs a new SpawnPointState object.
        /// </summary>
        public SpawnPointState()
        {
        }

        #endregion

        #region State Code
        /// <summary>
        /// Resumes a spawn point.
        /// </summary>
        public void Resume() { }
        #endregion

        #region Save and Load Code

        /// <summary>
        /// Saves the spawn point state.     
        /// </summary>
        public void Save(System.Xml.XmlWriter xmlWriter) { }

        /// <summary>
        /// Loads the spawn point state.
        /// </summary>
        public void Load(System.Xml.XmlReader xmlReader) { }

        #endregion        
    }
}
