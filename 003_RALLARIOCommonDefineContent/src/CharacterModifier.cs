/*
 * Describes a change to one character statistic: which statistic, an optional range of amounts, an
 * optional frequency range, the trigger that fires it and whether it applies only on success.
 * GenerateModified turns the range into a concrete CharacterStatistic by drawing one value.
 * ToString and GetModifierString render the statistic and range as text. Add and the + operator
 * build a new modifier whose range is shifted by a statistic's value.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class CharacterModifier
    {
        /// <summary>
        /// Trigger stays None when content omits it. The values follow declaration order, starting
        /// with None at 0.
        /// </summary>
        public enum CharacterModifierTrigger
        {
            None,
            Create,
            Acquire,
            Select,
            Use,
            StopUse,
            Deselect,
            Possess,
            Dispossess,
            Damage,
            Destroy,
            Affect,
            StopAffect,
            Encounter,
            StopEncounter,
            Impact,
            PostImpact,
            Charge,
            StopCharge,
            Idle,
            Act,
            StopAct,
            Move,
            StopMove,
            Hit,
            Miss
        }

        private CharacterStatistic.CharacterStatisticType statisticType;
        public CharacterStatistic.CharacterStatisticType StatisticType
        {
            get { return statisticType; }
            set { statisticType = value; }
        }


        /// <summary>
        /// Optional. When content leaves it out, it stays null, and GenerateModified then has no
        /// range to draw from.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public Int32Range ModifyRange;

        [ContentSerializer(Optional = true)]
        public Int32Range Frequency;

        private CharacterModifierTrigger trigger = CharacterModifierTrigger.None;
        [ContentSerializer(Optional = true)]
        public CharacterModifierTrigger Trigger
        {
            get { return trigger; }
            set { trigger = value; }
        }

        private bool onlyOnSuccess = false;
        [ContentSerializer(Optional = true)]
        public bool OnlyOnSuccess
        {
            get { return onlyOnSuccess; }
            set { onlyOnSuccess = value; }
        }

        /// <summary>
        /// Null unless content or code supplies AssetQualifiers.
        /// </summary>
        protected List<AssetQualifier> assetQualifiers = null;
        [ContentSerializer(Optional = true)]
        [XmlArray("AssetQualifiers")]
        [XmlArrayItem("Item", typeof(AssetQualifier))]
        public List<AssetQualifier> AssetQualifiers
        {
            get { return assetQualifiers; }
            set { assetQualifiers = value; }
        }

        /// <summary>
        /// Uses a new Random when none is passed. The new statistic takes this modifier's
        /// StatisticType and the value drawn by ModifyRange.GenerateValue. ModifyRange must be set
        /// before calling, otherwise the call throws NullReferenceException.
        /// </summary>
        public CharacterStatistic GenerateModified(Random random)
        {
            if (random == null) random = new Random();
            CharacterStatistic stat = new CharacterStatistic(statisticType, ModifyRange.GenerateValue(random));
            return stat;
        }

        public override string ToString()
        {
            StringBuilder result = new StringBuilder();
            result.Append(StatisticType.ToString() + ":");
            result.Append(this.ModifyRange.ToString());

            return result.ToString();
        }

        /// <summary>
        /// Unlike ToString, returns an empty string when the range runs from 0 to 0. For example,
        /// Minimum 0 and Maximum 0 gives an empty string, while Minimum 0 and Maximum 2 gives the
        /// statistic name, a colon and the range's text.
        /// </summary>
        public string GetModifierString()
        {
            StringBuilder result = new StringBuilder();
            if (ModifyRange.Minimum != 0 || ModifyRange.Maximum != 0)
            {
                result.Append(StatisticType.ToString() + ":");
                result.Append(this.ModifyRange.ToString());
            }

            return result.ToString();
        }

        /// <summary>
        /// The result gets only the shifted ModifyRange. Its StatisticType, Frequency, Trigger,
        /// OnlyOnSuccess and AssetQualifiers keep a new modifier's defaults rather than coming from
        /// value1. value1 must not be null.
        /// </summary>
        public static CharacterModifier Add(CharacterModifier value1, CharacterStatistic value2)
        {
            CharacterModifier result = new CharacterModifier();
            result.ModifyRange = value1.ModifyRange + value2.Value;
            return result;
        }

        /// <summary>
        /// Adds a CharacterStatistic to a CharacterModifier.
        /// </summary>
        public static CharacterModifier operator +(CharacterModifier value1, CharacterStatistic value2)
        {
            return Add(value1, value2);
        }
    }
}
