/*
 * Describes one typed, integer-valued property of a game item that the XNA content pipeline can
 * load, with Value and Data optional in content and CurrentValue kept out of it. Attributes of the
 * same type are summed or subtracted through the static Add and Subtract methods or the + and -
 * operators, which build a new attribute, and mixing types throws. ApplyMinimum and ApplyMaximum
 * clamp Value in place, and the string methods format it as type name and value.
 */
using System;
using System.Text;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class ItemAttribute
    {
        public enum ItemAttributeType
        {
            None,

            Usable,
            Collectable,
            Durable,
            Valuable,
            Pickable,
            Throwable,
            Selectable,
            Carryable,
            Droppable,
            Whisperable,
            Edible,
            Ownable,
            Offensive,
            Defensive,
            Influence,
            Affect,
            Groupable,
            Repeatable,
            Combinable,
            Absorbable,
            Exclusivity,
            Traversable,
            Challengable,
            Achieveable,
            Transferable,
            Saleable,
            Displayable,
            Targetable,
            Startable,
            Restartable,
            Rechargeable,
            Moveable,
            Reusable,
            Cyclable,
            Directionality,
            Density,
            Stateful,
            Automated,
            Pinnable,
            Lockable,
            Segmentable,
            Reclaimable,
            Fillable,
            Powerable,
            Sleepable,
            Explodable,
            Actionable,
            Inventoriable,
            Stackable,
            Entrappable,
            Flyable,
            Spreadable,
            Impassable,
            Buildable,
            Leakable,
            EffectiveRange,
        }

        private ItemAttributeType attributeType;
        [ContentSerializer(Optional=true)]
        public int Value;
        [ContentSerializer(Optional = true)]
        public string Data;

        /// <summary>
        /// Runtime-only value that is never read from or written to content; the two-argument
        /// constructor starts it equal to Value.
        /// </summary>
        [ContentSerializerIgnore]
        public int CurrentValue;

        public ItemAttributeType AttributeType
        {
            get { return attributeType; }
            set { attributeType = value; }
        }

        /// <summary>
        /// Tests only Value, not CurrentValue.
        /// </summary>
        public bool IsZero
        {
            get { return Value == 0; }
        }

        public ItemAttribute()
        {
        }

        public ItemAttribute(ItemAttributeType attributeType, int value)
            : this()
        {
            this.attributeType = attributeType;
            this.Value = value;
            this.CurrentValue = value;
        }

        public static ItemAttribute Combine(ItemAttribute attr1, ItemAttribute attr2)
        {
            return null;
        }

        /// <summary>
        /// Nulls are handled before types. If both are present they must share a type, and the
        /// result is a new attribute whose Value and CurrentValue are the sum: Durable:3 plus
        /// Durable:4 gives Durable:7. If only one is non-null, that same instance is returned
        /// rather than a copy. If both are null, the result is null.
        /// </summary>
        public static ItemAttribute Add(ItemAttribute value1, ItemAttribute value2)
        {
            ItemAttribute result = null;

            if ((value1 != null) && (value2 != null))
            {
                if (value1.attributeType == value2.attributeType)
                {
                    // Data from either operand is not carried into the sum.
                    result = new ItemAttribute(value1.attributeType, value1.Value + value2.Value);
                }
                else
                {
                    // attrs must be of the same type!
                    throw new Exception("Both values provided must be of the same AttributeType");
                }
            }
            else if (value1 != null)
            {
                result = value1;
            }
            else
            {
                result = value2;
            }
            return result;
        }

        public static ItemAttribute operator +(ItemAttribute value1, ItemAttribute value2)
        {
            return Add(value1, value2);
        }

        /// <summary>
        /// Both arguments are read directly, so a null argument raises NullReferenceException at
        /// the type comparison.
        /// </summary>
        public static ItemAttribute Subtract(ItemAttribute value1, ItemAttribute value2)
        {
            ItemAttribute result = null;

            // Basically combine the attributes if they are of the same type.
            if (value1.attributeType == value2.attributeType)
            {
                // The result can go negative, e.g. Density:2 minus Density:5 gives Density:-3,
                // with CurrentValue set to that difference.
                result = new ItemAttribute(value1.attributeType, value1.Value - value2.Value);
            }
            else
            {
                // attrs must be of the same type!
                throw new Exception("Both values provided must be of the same AttributeType");
            }
            return result;
        }

        public static ItemAttribute operator -(ItemAttribute value1, ItemAttribute value2)
        {
            return Subtract(value1, value2);
        }

        /// <summary>
        /// Raises Value to at least the other attribute's Value, so 3 with a minimum of 5 becomes
        /// 5. The other attribute's type is not checked, and CurrentValue is left unchanged.
        /// </summary>
        public void ApplyMinimum(ItemAttribute minimumValue)
        {
            Value = Math.Max(Value, minimumValue.Value);
        }

        public void ApplyMaximum(ItemAttribute maximumValue)
        {
            // Mirror of ApplyMinimum: a Value of 8 with a maximum of 5 becomes 5.
            Value = Math.Min(Value, maximumValue.Value);
        }

        public override string ToString()
        {
            StringBuilder output = new StringBuilder();

            output.Append(AttributeType.ToString() + ":");
            output.Append(Value.ToString());

            return output.ToString();
        }

        /// <summary>
        /// Returns an empty string when Value is zero, so a zero attribute adds no text. Otherwise
        /// it uses the same format as ToString, e.g. "Offensive:4".
        /// </summary>
        public string GetModifierString()
        {
            StringBuilder output = new StringBuilder();
            
            if ( Value != 0 )
            {
                output.Append(AttributeType.ToString() + ":");
                output.Append(Value.ToString());
            }

            return output.ToString();
        }

        /// <summary>
        /// Copies all four values into a new instance and returns it as object, so callers must
        /// cast it back.
        /// </summary>
        public Object Clone()
        {
            ItemAttribute attr = new ItemAttribute();
            attr.AttributeType = AttributeType;
            attr.Value = Value;
            attr.CurrentValue = CurrentValue;
            attr.Data = Data;
            return attr;
        }
    }
}
