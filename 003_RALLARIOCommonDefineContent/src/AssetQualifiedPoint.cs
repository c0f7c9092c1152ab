/*
 * Describes a point on a map that content can load: a map name, a position and a facing, plus
 * optional priority and usage-limit ranges and a list of asset qualifiers. TimesUsed and InUse are
 * skipped by the content serializer and start at 0 and false. Anything that hands the point out
 * has to set and reset them itself.
 */
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class AssetQualifiedPoint
    {
        #region public Members
        private string mapName;
        [ContentSerializer(Optional = true)]
        public string MapName
        {
            get { return mapName; }
            set { mapName = value; }
        }
        private Point position;
        public Point Position
        {
            get { return position; }
            set { position = value; }
        }

        private Direction faceDirection;
        public Direction FaceDirection
        {
            get { return faceDirection; }
            set { faceDirection = value; }
        }
        private Int32Range priority;
        [ContentSerializer(Optional = true)]
        public Int32Range Priority
        {
            get { return priority; }
            set { priority = value; }
        }

        private Int32Range maxTimesUsed;
        [ContentSerializer(Optional = true)]
        public Int32Range MaxTimesUsed
        {
            get { return maxTimesUsed; }
            set { maxTimesUsed = value; }
        }

        private int timesUsed = 0;
        [ContentSerializerIgnore()]
        public int TimesUsed
        {
            get { return timesUsed; }
            set { timesUsed = value; }
        }

        private bool inUse = false;
        [ContentSerializerIgnore()]
        public bool InUse
        {
            get { return inUse; }
            set { inUse = value; }
        }

        /// <summary>
        /// Stays null when content gives no AssetQualifiers element, so readers must check for null
        /// before looping. In XML the entries sit under an AssetQualifiers element, each as an Item
        /// element.
        /// </summary>
        protected List<AssetQualifier> assetQualifiers = null;
        [XmlArray("AssetQualifiers")]
        [ContentSerializer(Optional = true)]
        [XmlArrayItem("Item", typeof(AssetQualifier))]
        public List<AssetQualifier> AssetQualifiers
        {
            get { return assetQualifiers; }
            set { assetQualifiers = value; }
        }

        #endregion
    }
}
