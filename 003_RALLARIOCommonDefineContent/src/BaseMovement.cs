using System.Collections.Generic;

using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// An ordered list of segments, with delays before the first segment and after the last.
    /// </summary>
    public class BaseMovement
    {
        protected List<BaseSegment> movements = new List<BaseSegment>();
        protected int startDelay;
        protected int endDelay;

        /// <summary>
        /// No time unit is given for these delays here, so the playing code decides how they are
        /// read.
        /// </summary>
        public int StartDelay { get { return startDelay; } set { startDelay = value; } }
        public int EndDelay { get { return endDelay; } set { endDelay = value; } }

        /// <summary>
        /// Segments are serialized as "Item" elements and run in list order.
        /// </summary>
        [XmlArray("Movements"),
        XmlArrayItem("Item", typeof(BaseSegment))]
        public List<BaseSegment> Movements { get { return movements; } set { movements = value; } }
    }
}
