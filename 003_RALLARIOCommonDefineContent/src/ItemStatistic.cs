/*
 * Holds one typed item value with two numbers: a Value stored in content and a runtime
 * CurrentValue that neither serializer reads or writes. Add merges two instances of one type by
 * cloning the first and summing CurrentValue under an optional cap. Subtract builds a new instance
 * from the difference of Value, and the + and - operators forward to these two methods. Clone is
 * the copy step Add depends on, and ToString shows both numbers.
 */
using System;
using System.Linq;
using System.Text;

using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class ItemStatistic
    {
        /// <summary>
        /// Each entry records how several modifiers should combine, but the Add method in this
        /// class does not read this setting.
        /// </summary>
        public enum CombineStrategy
        {
            None = 0,
            Add,        // Default - Adds modifiers together
            Average,    // Takes the average of multiple modifiers
            Highest,    // Takes the highest valued modifier (can be negative numbers)
            Lowest,     // Takes the lowest valued modifier (can be negative numbers)
            Blend,      // Takes the non-zero numbers closest to 0
        }
        public enum ItemStatisticType
        {
            None = 0,
            Energy,
            Usability,
            Durability,
            Visibility,
            Points,
            Value,
            Count,
            Speed,
            MaxDamagePerHit,
        }

        private ItemStatisticType statisticType;
        [ContentSerializer(Optional = true)]
        public int Value;
        protected CombineStrategy combineStrategy;
        [ContentSerializer(Optional = true)]
        public int MaxCombineValue;
        /// <summary>
        /// CurrentValue is never loaded from content, so a deserialized instance starts at the 0
        /// set by the default constructor.
        /// </summary>
        [ContentSerializerIgnore]
        [XmlIgnore]
        public int CurrentValue;

        public ItemStatisticType StatisticType { get { return statisticType; } set { statisticType = value; } }
        [ContentSerializer(Optional = true)]
        public CombineStrategy CombineMethod { get { return combineStrategy; } set { combineStrategy = value; } }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public bool IsZero { get { return Value == 0; } }

        #region ICloneable Members

        public ItemStatistic()
            : base()
        {
            MaxCombineValue = 0;
            CurrentValue = 0;
        }

        public ItemStatistic(ItemStatisticType statisticType, int value)
            : this()
        {
            this.statisticType = statisticType;
            this.Value = value;
            CurrentValue = value;
        }

        /// <summary>
        /// Lets a caller give a remaining amount apart from Value; e.g. (Durability, 10, 4) yields
        /// Value 10 and CurrentValue 4.
        /// </summary>
        public ItemStatistic(ItemStatisticType statisticType, int value, int remainingValue)
            : this(statisticType, value)
        {
            CurrentValue = remainingValue;
        }

        /// <summary>
        /// At least one argument must be non-null. With both set, the result is a clone of value1,
        /// so its Value, CombineMethod and MaxCombineValue come from value1 and only CurrentValue
        /// changes.
        /// </summary>
        public static ItemStatistic Add(ItemStatistic value1, ItemStatistic value2)
        {
            ItemStatistic result = null;
            if ((value1 != null) && (value2 != null))
            {
                result = (ItemStatistic)value1.Clone();
                if (value1.statisticType == value2.statisticType)
                {
                    // A positive MaxCombineValue on either side caps the sum at the larger of the
                    // two caps. For example, CurrentValue 3 + 4 with caps 5 and 0 gives 5, while 3
                    // + 1 gives 4. A sum exactly equal to the cap also yields the cap.
                    if (value1.MaxCombineValue > 0 || value2.MaxCombineValue > 0)
                    {
                        int maxCombineValue = Math.Max(value1.MaxCombineValue, value2.MaxCombineValue);
                        result.CurrentValue = ((value1.CurrentValue + value2.CurrentValue) < maxCombineValue) ? value1.CurrentValue + value2.CurrentValue : maxCombineValue;
                    }
                    else
                    {
                        // Neither side sets a cap, so the sum is unbounded.
                        result.CurrentValue = value1.CurrentValue + value2.CurrentValue;
                    }
                }
                else
                {
                    throw new Exception("Both values provided must be of the same StatisticType");
                }
            }
            else if (value1 != null)
            {
                // A single non-null argument is still cloned, so the caller never gets back either
                // input instance.
                result = (ItemStatistic)value1.Clone();
            }
            else
            {
                result = (ItemStatistic)value2.Clone();
            }

            return result;
        }

        public static ItemStatistic operator +(ItemStatistic value1, ItemStatistic value2)
        {
            return Add(value1, value2);
        }

        /// <summary>
        /// Both arguments must be non-null. The result comes from the two-argument constructor, so
        /// its CurrentValue equals the new Value, e.g. Speed 8 - Speed 3 gives 5 for both. Its
        /// CombineMethod and MaxCombineValue keep their defaults.
        /// </summary>
        public static ItemStatistic Subtract(ItemStatistic value1, ItemStatistic value2)
        {
            ItemStatistic result = null;
            if (value1.statisticType == value2.statisticType)
            {
                result = new ItemStatistic(value1.statisticType, value1.Value - value2.Value);
            }
            else
            {
                throw new Exception("Both values provided must be of the same StatisticType");
            }

            return result;
        }

        public static ItemStatistic operator -(ItemStatistic value1, ItemStatistic value2)
        {
            return Subtract(value1, value2);
        }


        /// <summary>
        /// Clamps only Value, not CurrentValue, and does not compare types.
        /// </summary>
        public void ApplyMinimum(ItemStatistic minimumValue)
        {
            Value = Math.Max(Value, minimumValue.Value);
        }

        public void ApplyMaximum(ItemStatistic maximumValue)
        {
            Value = Math.Min(Value, maximumValue.Value);
        }

        public override string ToString()
        {
            StringBuilder S = new StringBuilder();

            // Structure: <StatisticType: currentValue\value>
            S.Append(StatisticType.ToString() + ":");
            // The separator is a single backslash, e.g. Energy with CurrentValue 4 and Value 10
            // prints Energy:4\10.
            S.Append(CurrentValue.ToString() + "\\" + Value.ToString());

            return S.ToString();
        }

        /// <summary>
        /// Shows Value alone and returns an empty string when Value is 0.
        /// </summary>
        public string GetModifierString()
        {
            StringBuilder S = new StringBuilder();

            // Structure: <StatisticType: value>
            if (Value != 0)
            {
                S.Append(StatisticType.ToString() + ":");
                S.Append(Value.ToString());
            }

            return S.ToString();
        }

        /// <summary>
        /// Copies all five stored values, including the runtime CurrentValue that serialization
        /// skips.
        /// </summary>
        public object Clone()
        {
            ItemStatistic clone = new ItemStatistic()
            {
                StatisticType = this.StatisticType,
                Value = this.Value,
                CombineMethod = this.CombineMethod,
                MaxCombineValue = this.MaxCombineValue,
                CurrentValue = this.CurrentValue,
            };
            return clone;
        }

        #endregion
    }
}
