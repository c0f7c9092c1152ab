/*
 * Base for content loaded from XML, carrying the asset's type and name. The content serializer
 * reads neither member.
 */
using System;
using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
        /// <summary>
        /// This class supports de-serializeable content derived from an xml file.
        /// </summary>
    public abstract class ContentObject
    {
        #region Public Fields
        /// <summary>
        /// With XmlSerializer this maps to a Type attribute on the element rather than to a child
        /// element.
        /// </summary>
        private string assetType;
        [XmlAttribute("Type")]
        [ContentSerializerIgnore()]
        public string AssetType
        {
            get { return assetType; }
            set { assetType = value; }
        }

        private string assetName;
        [ContentSerializerIgnore()]
        [XmlIgnore()]
        public string AssetName
        {
            get { return assetName; }
            set { assetName = value; }
        }

        #endregion
    }
}
