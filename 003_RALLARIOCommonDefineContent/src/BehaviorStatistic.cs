/*
 * Holds one typed behavior value that can be loaded through XNA's content serializer or through
 * XmlSerializer, and supports arithmetic on pairs of such values. Add and Subtract build new
 * instances when both sides share a type and throw when they do not. The + and - operators only
 * forward to them. ApplyMinimum and ApplyMaximum clamp Value in place against another instance,
 * and Clone copies the three stored values into a new object.
 */
using System;
using System.Linq;
using System.Text;

using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class BehaviorStatistic
    {
        public enum BehaviorStatisticType
        {
            None = 0,
            Aggression,
            Attention,
            Awareness,
            Energy,
            Entice,          // Curiosity for prey
            Flee,
            Flock,      // Farm animals will be herdlike.
            Greed,
            Perception, // For sentient animals
            Experience,
            Knowledge,
            Distract,   // Interfering behavior for predators
            Interfere,  // Interfering behavior for player
            Cautious,
            Curious,
        }

        protected BehaviorStatisticType statisticType;
        protected int myValue;
        protected int maxCombineValue;

        public virtual BehaviorStatisticType ModifierType { get { return statisticType; } set { statisticType = value; } }
        /// <summary>
        /// Value and MaxCombineValue are optional in content, so an entry that leaves them out
        /// keeps 0.
        /// </summary>
        [ContentSerializer(Optional = true)]
        [XmlElement("Value")]
        public int Value { get { return myValue; } set { myValue = value; } }
        [ContentSerializer(Optional = true)]
        [XmlElement("MaxCombineValue")]
        public int MaxCombineValue { get { return maxCombineValue; } set { maxCombineValue = value; } }
        /// <summary>
        /// Excluded from both serializers because it is computed from Value on each read.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public bool IsZero { get { return Value == 0; } }
        #region ICloneable Members

        public BehaviorStatistic()
            : base()
        {
        }

        public BehaviorStatistic(BehaviorStatisticType modifierType, int value)
            : this()
        {
            this.statisticType = modifierType;
            this.Value = value;
        }

        /// <summary>
        /// With both arguments set, returns a new instance of the shared type whose Value is the
        /// sum, e.g. Aggression 3 + Aggression 4 gives Aggression 7; MaxCombineValue is neither
        /// read nor carried over. With one argument null, the other instance itself is returned
        /// rather than a copy, and with both null the result is null.
        /// </summary>
        public static BehaviorStatistic Add(BehaviorStatistic value1, BehaviorStatistic value2)
        {
            BehaviorStatistic result = null;
            if ((value1 != null) && (value2 != null))
            {
                if (value1.statisticType == value2.statisticType)
                {
                    result = new BehaviorStatistic(value1.statisticType, value1.Value + value2.Value);
                }
                else
                {
                    throw new Exception("Both values provided must be of the same Statistic Type");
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

        public static BehaviorStatistic operator +(BehaviorStatistic value1, BehaviorStatistic value2)
        {
            return Add(value1, value2);
        }

        /// <summary>
        /// Unlike Add, there is no null branch, so both arguments must be non-null; e.g. Energy 5 -
        /// Energy 2 gives a new Energy 3.
        /// </summary>
        public static BehaviorStatistic Subtract(BehaviorStatistic value1, BehaviorStatistic value2)
        {
            BehaviorStatistic result = null;
            if (value1.statisticType == value2.statisticType)
            {
                result = new BehaviorStatistic(value1.statisticType, value1.Value - value2.Value);
            }
            else
            {
                throw new Exception("Both values provided must be of the same Statistic Type");
            }

            return result;
        }

        public static BehaviorStatistic operator -(BehaviorStatistic value1, BehaviorStatistic value2)
        {
            return Subtract(value1, value2);
        }


        /// <summary>
        /// Raises Value to at least the other instance's Value and does not compare types; e.g. 3
        /// against a minimum of 5 becomes 5, while 7 stays 7.
        /// </summary>
        public void ApplyMinimum(BehaviorStatistic minimumValue)
        {
            Value = Math.Max(Value, minimumValue.Value);
        }

        /// <summary>
        /// Lowers Value to at most the other instance's Value; e.g. 7 against a maximum of 5
        /// becomes 5.
        /// </summary>
        public void ApplyMaximum(BehaviorStatistic maximumValue)
        {
            Value = Math.Min(Value, maximumValue.Value);
        }

        public override string ToString()
        {
            StringBuilder S = new StringBuilder();

            // Structure: <ModifierType: value>
            S.Append(ModifierType.ToString() + ":");
            S.Append(Value.ToString());

            return S.ToString();
        }

        /// <summary>
        /// Uses the same "Type:value" form as ToString, such as "Flee:2", but returns an empty
        /// string when Value is 0.
        /// </summary>
        public string GetModifierString()
        {
            StringBuilder S = new StringBuilder();

            // Structure: <StatisticType: value>
            if (Value != 0)
            {
                S.Append(ModifierType.ToString() + ":");
                S.Append(Value.ToString());
            }

            return S.ToString();
        }

        /// <summary>
        /// Setting ModifierType goes through the virtual property, so an override in a subclass
        /// also applies to the copy.
        /// </summary>
        public object Clone()
        {
            BehaviorStatistic clone = new BehaviorStatistic()
            {
                ModifierType = this.ModifierType,
                Value = this.Value,
                MaxCombineValue = this.MaxCombineValue,
            };
            return clone;
        }

        #endregion
    }
}
