/*
 * Pairs an item attribute type with a required value range, an optional influence range and
 * optional data text. The Min and Max properties expose the range ends to code and are skipped by
 * both serializers.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class ItemAttributeRange
    {
        #region Public Members

        private ItemAttribute.ItemAttributeType attributeType;
        public ItemAttribute.ItemAttributeType AttributeType
        {
            get { return attributeType; }
            set { attributeType = value; }
        }

        /// <summary>
        /// Has no Optional flag, so content must supply Range.
        /// </summary>
        public Int32Range Range;

        [ContentSerializer(Optional = true)]
        public Int32Range Influence;

        [ContentSerializer(Optional = true)]
        public string Data;

        /// <summary>
        /// Reads and writes Range.Minimum in place. Like the other three accessors, it throws
        /// NullReferenceException while its range is null.
        /// </summary>
        [ContentSerializerIgnore()]
        [XmlIgnore()]
        public int RangeMin
        {
            get { return Range.Minimum; }
            set { Range.Minimum = value; }
        }

        [ContentSerializerIgnore()]
        [XmlIgnore()]
        public int RangeMax
        {
            get { return Range.Maximum; }
            set { Range.Maximum = value; }
        }

        [ContentSerializerIgnore()]
        [XmlIgnore()]
        public int InfluenceMin
        {
            get { return Influence.Minimum; }
            set { Influence.Minimum = value; }
        }

        [ContentSerializerIgnore()]
        [XmlIgnore()]
        public int InfluenceMax
        {
            get { return Influence.Maximum; }
            set { Influence.Maximum = value; }
        }

        #endregion
    }
}
