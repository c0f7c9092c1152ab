using System;

using Microsoft.Xna.Framework;

using System.Xml;

namespace MK.Storage
{
    /// <summary>
    /// Object for managing state of all contend in the active game scene
    /// </summary>
    public class ItemStatisticStatusState
    {
        #region Initialization

        public ItemStatisticStatusState()
        {
        }
        #endregion

        #region Update and Draw
        public void Resume()
        {
        }
        #endregion

        #region Save/Load
        /// <param name="xmlWriter"></param>
        public void Save(XmlWriter xmlWriter)
        {
        }

        /// <param name="xmlReader"></param>
        public void Load(XmlReader xmlReader)
        {
        }
        #endregion
    }
}
