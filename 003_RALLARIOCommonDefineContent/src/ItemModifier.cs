/*
 * Describes how an item changes one statistic and turns that description into concrete values.
 * ItemStatisticModifier pairs a statistic type and trigger with several integer ranges and
 * optional asset restrictions, while ItemModifier is a reduced form with only the type, trigger,
 * ModifyRange and Frequency. Both sample ModifyRange with a Random to produce an ItemStatistic and
 * format themselves as the type name, a colon and the range text. Both also support adding an
 * ItemStatistic, which gives a new modifier whose ModifyRange is shifted by that statistic's
 * value.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content
{
	/// <summary>
	/// Statistic Modifier for Items
	/// </summary>
	public class ItemStatisticModifier
	{
		/// <summary>
		/// Both start at None; Trigger is marked Optional for the content serializer while
		/// StatisticType carries no such attribute.
		/// </summary>
		private ItemStatistic.ItemStatisticType statisticType = ItemStatistic.ItemStatisticType.None;
		private ItemModifier.ItemModifierTrigger trigger = ItemModifier.ItemModifierTrigger.None;

		/// <summary>
		/// ModifyRange and Frequency have no initializer, unlike the other ranges, so they stay null
		/// until content or code assigns them, and their Min/Max properties need them assigned.
		/// </summary>
		[ContentSerializer(Optional = true)]
		public Int32Range ModifyRange;
		/// <summary>
		/// Duration, Distance, AppliedCountRange and AffectLifetime start as new ranges, so their
		/// Min/Max properties can be used before any content assigns them.
		/// </summary>
		[ContentSerializer(Optional = true)]
		public Int32Range Duration = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range Frequency;
		[ContentSerializer(Optional = true)]
		public Int32Range Distance = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range AppliedCountRange = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range AffectLifetime = new Int32Range();

		/// <summary>
		/// Restrictions stays null unless content or code assigns a list; no member of this class
		/// filters by it.
		/// </summary>
		[ContentSerializer(Optional = true)]
		public List<AssetQualifier> Restrictions = null;

		public ItemStatistic.ItemStatisticType StatisticType
		{
			get { return statisticType; }
			set { statisticType = value; }
		}

		[ContentSerializer(Optional = true)]
		public ItemModifier.ItemModifierTrigger Trigger
		{
			get { return trigger; }
			set { trigger = value; }
		}

		#region Range Properties
		/// <summary>
		/// The Min/Max properties are hidden from both XML and content serialization, so each bound
		/// is stored only through its range field; writing one changes the underlying range
		/// directly.
		/// </summary>
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int ModifyRangeMin
		{
			get
			{
				return ModifyRange.Minimum;
			}
			set
			{
				ModifyRange.Minimum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int ModifyRangeMax
		{
			get
			{
				return ModifyRange.Maximum;
			}
			set
			{
				ModifyRange.Maximum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int FrequencyMin
		{
			get
			{
				return Frequency.Minimum;
			}
			set
			{
				Frequency.Minimum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int FrequencyMax
		{
			get
			{
				return Frequency.Maximum;
			}
			set
			{
				Frequency.Maximum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int DurationMin
		{
			get
			{
				return Duration.Minimum;
			}
			set
			{
				Duration.Minimum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int DurationMax
		{
			get
			{
				return Duration.Maximum;
			}
			set
			{
				Duration.Maximum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int DistanceMin
		{
			get
			{
				return Distance.Minimum;
			}
			set
			{
				Distance.Minimum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int DistanceMax
		{
			get
			{
				return Distance.Maximum;
			}
			set
			{
				Distance.Maximum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int AppliedCountMin
		{
			get
			{
				return AppliedCountRange.Minimum;
			}
			set
			{
				AppliedCountRange.Minimum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int AppliedCountMax
		{
			get
			{
				return AppliedCountRange.Maximum;
			}
			set
			{
				AppliedCountRange.Maximum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int AffectLifetimeMin
		{
			get
			{
				return AffectLifetime.Minimum;
			}
			set
			{
				AffectLifetime.Minimum = value;
			}
		}
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int AffectLifetimeMax
		{
			get
			{
				return AffectLifetime.Maximum;
			}
			set
			{
				AffectLifetime.Maximum = value;
			}
		}
		#endregion
		#region Generators

		/// <summary>
		/// Passing null makes the other overload create a new Random for this call; pass a shared
		/// Random to draw a series of values from one generator.
		/// </summary>
		public ItemStatistic GenerateModified()
		{
			return GenerateModified(null);
		}

		/// <summary>
		/// Generate Modified value from the statistic
		/// </summary>
		/// <returns>A modified value from this Modifier</returns>
		public ItemStatistic GenerateModified(Random random)
		{
			if (random == null)
			{
				random = new Random();
			}
			// The result keeps this modifier's statistic type and takes its value from
			// ModifyRange.GenerateValue; the trigger and the other ranges play no part here.
			ItemStatistic stat = new ItemStatistic(this.statisticType, this.ModifyRange.GenerateValue(random));
			return stat;
		}

		#endregion

		#region Misc.

		/// <summary>
		/// ToString always includes the range, even when both bounds are zero.
		/// </summary>
		public override string ToString()
		{
			StringBuilder builder = new StringBuilder();
			builder.Append(this.StatisticType.ToString() + ":");
			builder.Append(this.ModifyRange.ToString());
			return builder.ToString();
		}

		public string GetModifierString()
		{
			StringBuilder builder = new StringBuilder();
			// When both bounds are zero the string stays empty, so a ModifyRange of 0 to 0 shows
			// nothing, while a range of 0 to 5 still prints the type and range.
			if (this.ModifyRange.Minimum != 0 || this.ModifyRange.Maximum != 0)
			{
				builder.Append(this.StatisticType.ToString() + ":");
				builder.Append(this.ModifyRange.ToString());
			}
			return builder.ToString();
		}

		#endregion

		#region Operators

		/// <summary>
		/// The result is value1 with ModifyRange shifted by value2.Value; its other ranges and
		/// restrictions are the same objects as value1's.
		/// </summary>
		public static ItemStatisticModifier Add(ItemStatisticModifier value1, ItemStatistic value2)
		{
			// Add copies type and trigger from value1 and never reads value2's statistic type, so
			// adding a statistic of another type still shifts this range.
			ItemStatisticModifier stat = new ItemStatisticModifier();
			stat.statisticType = value1.statisticType;
			stat.trigger = value1.trigger;
			stat.ModifyRange = value1.ModifyRange + value2.Value;
			stat.Duration = value1.Duration;
			stat.Frequency = value1.Frequency;
			stat.Distance = value1.Distance;
			stat.AppliedCountRange = value1.AppliedCountRange;
			stat.AffectLifetime = value1.AffectLifetime;
			stat.Restrictions = value1.Restrictions;
			return stat;
		}

		public static ItemStatisticModifier operator +(ItemStatisticModifier value1, ItemStatistic value2) { return Add(value1, value2); }

		#endregion
	}

	/// <summary>
	/// ItemModifier has no parameterless GenerateModified, so callers pass a Random or null; it
	/// carries no Duration, Distance, count, lifetime or restriction data.
	/// </summary>
	public class ItemModifier
	{
		/// <summary>
		/// Each trigger has an explicit number, so reordering the members does not change the value
		/// a trigger maps to.
		/// </summary>
		public enum ItemModifierTrigger
		{
			None = 0,
			Create = 1,
			Acquire = 2,
			Select = 3,
			Use = 4,
			StopUse = 5,
			Deselect = 6,
			Possess = 7,
			Dispossess = 8,
			Damage = 9,
			Destroy = 10,
			Charge = 11,
			ChargeComplete = 12,
			Encounter = 13,
			StopEncounter = 14,
			Start = 15,
			Stop = 16,
			Impact = 17,
			Drop = 18,
			Pickup = 198,
		}

		private ItemStatistic.ItemStatisticType statisticType = ItemStatistic.ItemStatisticType.None;
		/// <summary>
		/// ModifyRange and Frequency have no initializer here either, so ModifyRange must be
		/// assigned before GenerateModified, ToString or GetModifierString run.
		/// </summary>
		[ContentSerializer(Optional = true)]
		public Int32Range ModifyRange;
		[ContentSerializer(Optional = true)]
		public Int32Range Frequency;
		private ItemModifierTrigger trigger = ItemModifierTrigger.None;

		public ItemStatistic.ItemStatisticType StatisticType
		{
			get { return statisticType; }
			set { statisticType = value; }
		}

		[ContentSerializer(Optional = true)]
		public ItemModifierTrigger Trigger
		{
			get { return trigger; }
			set { trigger = value; }
		}

		#region Generators

		/// <summary>
		/// Generate Modified value from the statistic
		/// </summary>
		/// <returns>A modified value from this Modifier</returns>
		public ItemStatistic GenerateModified(Random random)
		{
			// A null generator is replaced with a new Random, as in ItemStatisticModifier.
			if (random == null)
			{
				random = new Random();
			}
			ItemStatistic stat = new ItemStatistic(this.statisticType, this.ModifyRange.GenerateValue(random));
			return stat;
		}

		#endregion

		#region Misc

		public override string ToString()
		{
			StringBuilder builder = new StringBuilder();
			builder.Append(this.StatisticType.ToString() + ":");
			builder.Append(this.ModifyRange.ToString());
			return builder.ToString();
		}

		/// <summary>
		/// Returns an empty string when both ModifyRange bounds are zero, unlike ToString.
		/// </summary>
		public string GetModifierString()
		{
			StringBuilder builder = new StringBuilder();
			if (this.ModifyRange.Minimum != 0 || this.ModifyRange.Maximum != 0)
			{
				builder.Append(this.StatisticType.ToString() + ":");
				builder.Append(this.ModifyRange.ToString());
			}
			return builder.ToString();
		}

		#endregion

		#region Operators

		/// <summary>
		/// The result is value1 with ModifyRange shifted by value2.Value; its Frequency is the same
		/// object as value1's.
		/// </summary>
		public static ItemModifier Add(ItemModifier value1, ItemStatistic value2)
		{
			// Only type, trigger and Frequency are carried over besides the shifted ModifyRange,
			// since this class holds no other data to copy.
			ItemModifier stat = new ItemModifier();
			stat.statisticType = value1.statisticType;
			stat.trigger = value1.trigger;
			stat.ModifyRange = value1.ModifyRange + value2.Value;
			stat.Frequency = value1.Frequency;
			return stat;
		}

		/// <summary>
		/// The + operator only forwards to Add, so modifier + statistic and Add(modifier,
		/// statistic) behave the same.
		/// </summary>
		public static ItemModifier operator +(ItemModifier value1, ItemStatistic value2) { return Add(value1, value2); }

		#endregion
	}
}
