/*
 * Describes one behavior modification as content. It holds the behavior statistic type it changes,
 * six integer ranges (amount, frequency, duration, distance, applied count and affect lifetime),
 * the trigger event that applies it, and optional asset restrictions. Each range is serialized
 * once as an Int32Range field. The paired Min and Max properties are skipped by both serializers
 * and read or write that range's bounds. GenerateModified turns the amount range into a concrete
 * BehaviorStatistic. The + operator builds a new modifier whose amount range is ModifyRange plus
 * the statistic's Value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class BehaviorModifier
    {
        protected BehaviorStatistic.BehaviorStatisticType behaviorModifierType;
        public BehaviorStatistic.BehaviorStatisticType ModifierType
        {
            get { return behaviorModifierType; }
            set { behaviorModifierType = value; }
        }        

        /// <summary>
        /// A public field that starts as a fresh range, so the Min and Max wrappers below work
        /// without setup. Assigning null to it makes those wrappers throw.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public Int32Range ModifyRange = new Int32Range();
        
        /// <summary>
        /// A view over ModifyRange's bounds, ignored by the XML and content serializers so the
        /// values are written only once, through the range.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int ModifyRangeMin
        {
            get { return ModifyRange.Minimum; }
            set { ModifyRange.Minimum = value; }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int ModifyRangeMax
        {
            get { return ModifyRange.Maximum; }
            set { ModifyRange.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range FrequencyRange = new Int32Range();
        
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int FrequencyMin
        {
            get { return FrequencyRange.Minimum; }
            set { FrequencyRange.Minimum = value; }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int FrequencyMax
        {
            get { return FrequencyRange.Maximum; }
            set { FrequencyRange.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range DurationRange = new Int32Range();
        
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int DurationMin
        {
            get { return DurationRange.Minimum; }
            set { DurationRange.Minimum = value; }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int DurationMax
        {
            get { return DurationRange.Maximum; }
            set { DurationRange.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range DistanceRange = new Int32Range();
        
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int DistanceMin
        {
            get { return DistanceRange.Minimum; }
            set { DistanceRange.Minimum = value; }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int DistanceMax
        {
            get { return DistanceRange.Maximum; }
            set { DistanceRange.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range AppliedCountRange = new Int32Range();
        
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int AppliedCountMin
        {
            get { return AppliedCountRange.Minimum; }
            set { AppliedCountRange.Minimum = value; }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int AppliedCountMax
        {
            get { return AppliedCountRange.Maximum; }
            set { AppliedCountRange.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range AffectLifetime = new Int32Range();
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int AffectLifetimeMin
        {
            get { return AffectLifetime.Minimum; }
            set { AffectLifetime.Minimum = value; }
        }
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int AffectLifetimeMax
        {
            get { return AffectLifetime.Maximum; }
            set { AffectLifetime.Maximum = value; }
        }
        /// <summary>
        /// Trigger defaults to None (0) when content omits it. The members are numbered 0 through
        /// 21 in declaration order, so reordering them changes their numeric values.
        /// </summary>
        public enum ModifierTrigger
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
            StopAct
        }
        protected ModifierTrigger trigger;
        [ContentSerializer(Optional=true)]
        public ModifierTrigger Trigger
        {
            get { return trigger; }
            set { trigger = value; }
        }
        /// <summary>
        /// Unlike the ranges, this list has no initializer and stays null unless content or a
        /// caller supplies one.
        /// </summary>
        protected List<AssetQualifier> restrictions;
        [XmlArray("Restrictions")]
        [XmlArrayItem("Item", typeof(AssetQualifier))]
        [ContentSerializer(Optional = true)]
        public List<AssetQualifier> Restrictions
        {
            get { return restrictions; }
            set { restrictions = value; }
        }

        /// <summary>
        /// A null random is replaced with a new Random for this call. Only ModifyRange feeds the
        /// value; the other ranges and the trigger play no part here.
        /// </summary>
        public BehaviorStatistic GenerateModified(Random random)
        {
            if (random == null) random = new Random();

            BehaviorStatistic statistic = new BehaviorStatistic(behaviorModifierType, ModifyRange.GenerateValue(random));
            return statistic;
        }

        /// <summary>
        /// Always includes the type and range text, even when both bounds are zero, unlike
        /// GetModifierString.
        /// </summary>
        public override string ToString()
        {
            StringBuilder buffer = new StringBuilder();
            
            buffer.Append(ModifierType.ToString() + ":");
            buffer.Append(ModifyRange.ToString());

            return buffer.ToString();
        }

        public virtual string GetModifierString()
        {
            StringBuilder buffer = new StringBuilder();
            
            // Returns an empty string when both bounds are zero, so a modifier that changes
            // nothing produces no text.
            if ((ModifyRange.Minimum != 0) || (ModifyRange.Maximum != 0))
            {
                buffer.Append(ModifierType.ToString() + ":");
                buffer.Append(ModifyRange.ToString());
            }

            return buffer.ToString();
        }

        /// <summary>
        /// Both arguments must be non-null. The result carries only the combined ModifyRange; its
        /// type, trigger and other ranges take their defaults and are not copied from value1.
        /// </summary>
        public static BehaviorModifier Add(BehaviorModifier value1, BehaviorStatistic value2)
        {
            return new BehaviorModifier()
            {
                ModifyRange = value1.ModifyRange + value2.Value
            };
        }
        /// <summary>
        /// Delegates to Add, so modifier + statistic behaves exactly like Add.
        /// </summary>
        public static BehaviorModifier operator +(BehaviorModifier value1, BehaviorStatistic value2)
        {
            return BehaviorModifier.Add(value1, value2);
        }
    }
}
