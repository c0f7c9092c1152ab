/*
 * Defines the loadable records for item statistics, character attributes and placed content, along
 * with the binary readers that rebuild the placed-content entries from compiled content.
 * ItemStatisticRange wraps an ItemStatistic and two Int32Range values, and exposes flat
 * pass-through properties that the serializers skip. CharacterAttribute pairs an attribute type
 * with an integer. It supports addition and subtraction only between attributes of the same type.
 * ContentEntry, MapEntry and WorldEntry form an inheritance chain, and each reader first fills the
 * fields of its base type through ReadRawObject, then appends its own fields.
 */
using System;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;
using System.Text;
namespace RALLARIO.Common.Define.Content  {
    /// <summary>
    /// Every flat property below reads or writes straight through to statistic, Range or Influence,
    /// so no state is duplicated. The ignore attributes keep the serializers from writing those
    /// values a second time next to Statistic, Range and Influence.
    /// </summary>
    public class ItemStatisticRange      {
        private ItemStatistic statistic = new ItemStatistic();
        [XmlIgnore]
        [ContentSerializerIgnore]
        public ItemStatistic.ItemStatisticType StatisticType { get {
                return statistic.StatisticType;
            }
            set {
                statistic.StatisticType = value;
            }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public ItemStatistic.CombineStrategy CombineMethod { get {
                return statistic.CombineMethod;
            }
            set {
                statistic.CombineMethod = value;
            }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int MaxCombineValue{
            get {
                return statistic.MaxCombineValue;
            }
            set {
                statistic.MaxCombineValue = value;
            }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int RangeMin{
            get{
                return Range.Minimum;
            }
            set {
                Range.Minimum = value;
            }
        }
         [XmlIgnore]
         [ContentSerializerIgnore]
        public int RangeMax{
            get{
                return Range.Maximum;
            }
            set {
                Range.Maximum = value;
            }
        }
         [XmlIgnore]
         [ContentSerializerIgnore]
        public int InfluenceMin{
            get{
                return Influence.Minimum;
            }
            set {
                Influence.Minimum=value;
            }
        }

         [XmlIgnore]
         [ContentSerializerIgnore]
        public int InfluenceMax{
            get{
                return Influence.Maximum;
            }
            set {
                Influence.Maximum = value;
            }
        }

        /// <summary>
        /// Assigning a new ItemStatistic makes StatisticType, CombineMethod and MaxCombineValue
        /// read from and write to that new object from then on.
        /// </summary>
        public ItemStatistic Statistic { get { return statistic; }
            set { statistic = value; }
        }
        public Int32Range Range = new Int32Range();
        /// <summary>
        /// Influence is optional in content, so when it is omitted the field keeps the empty
        /// Int32Range created here.
        /// </summary>
        [ContentSerializer(Optional=true)]
        public Int32Range Influence=new Int32Range();
     }
}
namespace RALLARIO.Common.Define.Content.Characters {
    public class Stub {
        }
}

namespace RALLARIO.Common.Define.Content  {
    public class CharacterAttribute  {
        public enum CharacterAttributeType {
            None = 0,  Controllable=1,  Collectable=2,  Durable=3,
            Valuable=4,  Pickable=5,  Throwable=6,  Selectable=7,
            Carryable=8,  Droppable=9,  Whisperable=10, 
            Ownable=12, 
            Offensive=13,  Defensive=14,  Influence=15,  Affect=16,
            Groupable=17,  Repeatable=18, Combinable=19, Absorbable=20, 
            Exclusivity = 21, 
            Portable=23,
            Splittable=24,
            Enticeable=25,
            Eats=26,
            Rechargeable=27,
            Cyclable=28,
            Sleeps=29,
            Teleports=30,
            Rollable=31,
            Spawnable=32            

        }
        /// <summary>
        /// Values 11 and 22 are not assigned in the enum above.
        /// </summary>
        private CharacterAttributeType attributeType;
        [ContentSerializer(Optional=true)]
        public int Value;
        [ContentSerializer (Optional=true)]
        public string Data;

        /// <summary>
        /// CurrentValue is never loaded from content, so it stays 0 until code sets it.
        /// </summary>
        [ContentSerializerIgnore]
        public int CurrentValue;

        public CharacterAttributeType AttributeType {
            get {
                return attributeType;
            }
            set {
                attributeType = value;
            }
        }

        /// <summary>
        /// IsZero looks only at Value and ignores CurrentValue.
        /// </summary>
        public bool IsZero {
            get {
                return Value == 0;
            }
        }

        public CharacterAttribute() {
        }

        public CharacterAttribute(CharacterAttributeType attributeType, int value) : this() {
            this.attributeType = attributeType;
            Value = value;
        }

        public static CharacterAttribute Combine(CharacterAttribute attr1,
                                                 CharacterAttribute attr2) {
            CharacterAttribute result = null;

            return result;
        }

        /// <summary>
        /// If both arguments are non-null, Add returns a new attribute, for example Durable:5 plus
        /// Durable:3 gives a new Durable:8. If only one is non-null, that same instance is returned
        /// rather than a copy. If both are null, the result is null.
        /// </summary>
        public static CharacterAttribute Add(
            CharacterAttribute value1, CharacterAttribute value2
            ) {
            CharacterAttribute result = null;
            if (value1 != null && value2 != null) {
                if (value1.attributeType == value2.attributeType) {
                    result = new CharacterAttribute(
                        value1.attributeType, value1.Value + value2.Value);
                } else {
                    // Mixing types, such as Durable with Valuable, throws instead of picking one
                    // of the two types.
                    throw new Exception(
                        "Both values provided must be of the same AttributeType");
                }

            } else if (value1 != null) {
                result = value1;
            } else {
                result = value2;
            }
            return result;
        }

        /// <summary>
        /// The + operator inherits Add's null handling and its type check.
        /// </summary>
        public static CharacterAttribute operator +(
            CharacterAttribute value1, CharacterAttribute value2) {
            return Add(value1, value2);
        }

        /// <summary>
        /// Subtract reads the attribute type of both arguments, so both must be non-null. For
        /// example, Durable:5 minus Durable:3 gives a new Durable:2.
        /// </summary>
        public static CharacterAttribute Subtract(CharacterAttribute value1, 
                                                  CharacterAttribute value2) {
            CharacterAttribute result = null;
            if (value1.attributeType == value2.attributeType) {
                result = new CharacterAttribute(
                    value1.attributeType, value1.Value - value2.Value);
            } else {
                throw new Exception(
                    "Both values provided must be of the same AttributeType");
            }
            return result;
        }

        public static CharacterAttribute operator -(
            CharacterAttribute value1, CharacterAttribute value2) {
            return Subtract(value1, value2);
        }

        /// <summary>
        /// ApplyMinimum raises Value to at least the given floor and changes this instance in
        /// place. For example, a Value of 3 with a minimum of 5 becomes 5, while a Value of 7 stays
        /// 7.
        /// </summary>
        public void ApplyMinimum(CharacterAttribute minimumValue) {
            Value=Math.Max(Value, minimumValue.Value);
        }

        /// <summary>
        /// ApplyMaximum caps Value in place. For example, a Value of 9 with a maximum of 6 becomes
        /// 6.
        /// </summary>
        public void ApplyMaximum(CharacterAttribute maximumValue) {
            Value=Math.Min(Value, maximumValue.Value);
        }

        public override string ToString() {
            StringBuilder builder = new StringBuilder();
            builder.Append(AttributeType.ToString()+":");
            builder.Append(Value.ToString());
            return builder.ToString();
        }

        /// <summary>
        /// Unlike ToString, this returns an empty string when Value is 0. A non-zero value gives a
        /// result such as "Durable:-2".
        /// </summary>
        public string GetModifierString() {
            StringBuilder builder = new StringBuilder();
            if (Value != 0) {
                builder.Append(AttributeType.ToString() + ":");
                builder.Append(Value.ToString());
            }
            return builder.ToString();
        }

        /// <summary>
        /// The clone copies AttributeType, Value and CurrentValue into a new instance.
        /// </summary>
        public object Clone(){
            return new CharacterAttribute{AttributeType=this.AttributeType,Value=this.Value, 
                CurrentValue=CurrentValue} ;
            }

    }
}

namespace RALLARIO.Common.Define.Content {
    public class ContentEntry<T>
        where T : ContentObject {
        /// <summary>
        /// Count starts at 1, so an entry loaded without a Count still stands for one item.
        /// </summary>
        private int count=1;
        private string contentName;
        private T content;

        [ContentSerializer (Optional=true)]
        public string ContentName {
            get {
                return contentName;
            }
            set {
                contentName = value;
            }
        }

        /// <summary>
        /// Content is neither serialized nor read by the reader below. Only ContentName and Count
        /// come from the content stream, and Content must be assigned by other code.
        /// </summary>
        [ContentSerializerIgnore]
        [XmlIgnore]
        public T Content {
            get {
                return content;
            }
            set {
                content = value;
            }
        }


        
        [ContentSerializer (Optional=true)]
        public int Count {
            get {
                return count;
            }
            set {
                count = value;
            }
        }

        public ContentEntry() {
        }


        public class ContentEntryReader
            : ContentTypeReader<ContentEntry<T>> {
            /// <summary>
            /// When an existing instance is supplied, it is filled in place. The string-then-Int32
            /// order must match the order the data was written in. Any read failure propagates to
            /// the caller.
            /// </summary>
            protected override ContentEntry<T> Read(ContentReader input, ContentEntry<T> existingInstance) {
                ContentEntry<T> entry = existingInstance;
                if (entry == null) {
                    entry = new ContentEntry<T>();
                }
               try {
                   entry.ContentName= input.ReadString ();
                   entry.Count=input.ReadInt32();
               } catch (Exception ex){ex.ToString(); throw;}
                return entry;
            }
        }
    }
}

namespace RALLARIO.Common.Define.Content {
    public class MapEntry<T>
        : ContentEntry<T>
        where T : ContentObject {
        private Point mapPosition;
        private Direction direction;

        private  AnimatingSpriteContent mapSprite;

        public Point MapPosition {
            get {
                return mapPosition;
            }
            set {
                mapPosition = value;
            }
        }

        [ContentSerializer (Optional=true)]
        public Direction Direction {
            get {
                return direction;
            }
            set {
                direction = value;
            }
        }
        public override bool Equals (object obj)
        {
            MapEntry<T> entry=obj as MapEntry<T>;
            // Content is compared by reference, since == on the type parameter T does not call any
            // overloaded operator. ContentName, Count and MapSprite do not take part in equality.
            return entry != null && entry.Content == Content&&
                entry.mapPosition == mapPosition &&
            entry.Direction == Direction;
        }

        /// <summary>
        /// The hash uses the same three values that Equals compares, so entries that are equal
        /// produce equal hashes.
        /// </summary>
        public override int GetHashCode ()
        {
            return HashCode.Combine (Content, mapPosition, Direction);
        }


        [ContentSerializer (Optional=true)]
        public AnimatingSpriteContent MapSprite {
            get {
                return mapSprite;
            }
            set {
                mapSprite = value;
            }
        }

        public MapEntry() {
        }

        public class MapEntryReader
            : ContentTypeReader<MapEntry<T>> {
            /// <summary>
            /// The layout is the ContentEntry fields (name, then count) first, then a Point, then
            /// the direction stored as an Int32. Passing entry to ReadRawObject fills the base
            /// fields on this same object instead of creating a new one. MapSprite is not read
            /// here.
            /// </summary>
            protected override MapEntry<T> Read(ContentReader input, MapEntry<T> existingInstance) {
                MapEntry<T> entry = existingInstance;
                if (entry == null) {
                    entry = new MapEntry<T>();
                }
                input.ReadRawObject<ContentEntry<T>>(entry);
                entry.MapPosition = input.ReadObject<Point>();
                // The integer is cast straight to Direction, so a stored number with no matching
                // enum member still produces a Direction value.
                entry.Direction = (Direction)input.ReadInt32();

                return entry;
            }
        }
    }
}

namespace RALLARIO.Common.Define.Content {

    public class WorldEntry<T>
        : MapEntry<T>
        where T : ContentObject {

        private string mapContentName;

        public string MapContentName {
            get {
                return mapContentName;
            }
            set {
                mapContentName = value;
            }
        }
        public WorldEntry() {
        }

        public class WorldEntryReader
            : ContentTypeReader<WorldEntry<T>> {
            /// <summary>
            /// The layout extends the MapEntry layout by one trailing string. ReadRawObject fills
            /// the inherited name, count, position and direction on this same instance before
            /// MapContentName is read.
            /// </summary>
            protected override WorldEntry<T> Read(ContentReader input, WorldEntry<T> existingInstance) {
                WorldEntry<T> entry = existingInstance;
                if (entry == null) {
                    entry = new WorldEntry<T>();
                }
                input.ReadRawObject<MapEntry<T>>(entry);
                entry.MapContentName = input.ReadString();
                return entry;
            }
        }
    }
}
