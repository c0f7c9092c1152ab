/*
 * Holds an Int32Range that is given when the object is built and exposes it read-only through
 * Range. The XmlReader constructor sends its reader to Load.
 */
using System;

using RALLARIO.Common.Define.Content;

using CALNELIA.Common;
using CALNELIA.World;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Content;

using System.Xml;

namespace CALNELIA.Common
{
    public class Int32RangeStatus
    {
        #region construction

        public Int32RangeStatus(Int32Range range)
        {
            this.range = range;
        }

        public Int32RangeStatus(XmlReader xmlReader)
        {
            Load(xmlReader);
        }
        #endregion
        /// <summary>
        /// Only the range constructor sets this. It is protected, so subclasses can read and
        /// replace it.
        /// </summary>
        protected Int32Range range;

        public Int32Range Range { get { return range; } }



        public void Resume()
        {
        }

        #region Serialization

        public void Save(XmlWriter xmlWriter)
        {
        }

        public void Load(XmlReader xmlReader)
        {
        }
        #endregion
    }
}
