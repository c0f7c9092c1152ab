namespace RALLARIO.Common.Define.Content
{
	using System;
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Content definition of an item: its usage and intent, ranged statistics and attributes,
	/// modifiers for itself and a target, character qualifications and a preset movement sequence.
	/// </summary>
	public class ItemDefinition : ContentObject
	{
		/// <summary>
		/// The name
		/// </summary>
		private string name;

		/// <summary>
		/// The description
		/// </summary>
		private string description;

		/// <summary>
		/// The usage
		/// </summary>
		private ItemUsage usage;
		
		/// <summary>
		/// The intent
		/// </summary>
		private ItemIntent intent;

		/// <summary>
		/// The item statistics
		/// </summary>
		private List<ItemStatisticRange> itemStatistics = new List<ItemStatisticRange>();

		/// <summary>
		/// The item attributes
		/// </summary>
		private List<ItemAttributeRange> itemAttributes = new List<ItemAttributeRange>();

		/// <summary>
		/// The item statistic modifications
		/// </summary>
		private List<ItemStatisticModifier> itemStatisticModifications = new List<ItemStatisticModifier>();

		/// <summary>
		/// The target item statistic modifications
		/// </summary>
		private List<ItemStatisticModifier> targetItemStatisticModifications = new List<ItemStatisticModifier>();

		/// <summary>
		/// The character statistic modifications
		/// </summary>
		private List<CharacterStatisticModifier> characterStatisticModifications = new List<CharacterStatisticModifier>();

		/// <summary>
		/// The target character statistic modifications
		/// </summary>
		private List<CharacterStatisticModifier> targetCharacterStatisticModifications = new List<CharacterStatisticModifier>();

		/// <summary>
		/// The character qualifications
		/// </summary>
		protected List<AssetQualifier> characterQualifications = new List<AssetQualifier>();

		/// <summary>
		/// The preset speed
		/// </summary>
		protected int presetSpeed = 3;

		/// <summary>
		/// The auto reverse preset
		/// </summary>
		protected bool autoReversePreset;

		/// <summary>
		/// The repeat preset
		/// </summary>
		protected bool repeatPreset;

		/// <summary>
		/// The preset movements
		/// </summary>
		protected List<BaseMovement> presetMovements = new List<BaseMovement>();

		/// <summary>
		/// Gets or sets the name.
		/// </summary>
		/// <value>
		/// The name.
		/// </value>
		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		/// <summary>
		/// Gets or sets the description.
		/// </summary>
		/// <value>
		/// The description.
		/// </value>
		public string Description
		{
			get { return description; }
			set { description = value; }
		}

		/// <summary>
		/// Gets or sets the item usage.
		/// </summary>
		/// <value>
		/// The item usage.
		/// </value>
		[ContentSerializer(Optional = true)]
		public ItemUsage Usage
		{
			get { return usage; }
			set { usage = value; }
		}

		/// <summary>
		/// Gets or sets the item intent.
		/// </summary>
		/// <value>
		/// The item intent.
		/// </value>
		[ContentSerializer(Optional = true)]
		public ItemIntent Intent
		{
			get { return intent; }
			set { intent = value; }
		}
		
		/// <summary>
		/// Gets or sets the item attributes.
		/// </summary>
		/// <value>
		/// The item attributes.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("ItemAttributes")]
		[XmlArrayItem("Item", typeof(ItemAttributeRange))]
		public List<ItemAttributeRange> ItemAttributes
		{
			get { return itemAttributes; }
			set { itemAttributes = value; }
		}

		/// <summary>
		/// Determines whether [is it] [the specified type].
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public bool IsIt(ItemAttribute.ItemAttributeType type)
		{
			if (this.GetItemAttribute(type) != null)
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Gets the item attribute.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public ItemAttributeRange GetItemAttribute(ItemAttribute.ItemAttributeType type)
		{
			// Scans the whole list without stopping early, so with duplicate types the last match
			// wins; null when none match or the list is empty.
			ItemAttributeRange attribute = null;

			itemAttributes.ForEach(item =>
			{
				if (item.AttributeType == type)
				{
					attribute = item;
				}
			});

			return attribute;
		}

		/// <summary>
		/// Gets or sets the item statistics.
		/// </summary>
		/// <value>
		/// The item statistics.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("ItemStatistics")]
		[XmlArrayItem("Item", typeof(ItemStatisticRange))]
		public List<ItemStatisticRange> ItemStatistics
		{
			get { return itemStatistics; }
			set { itemStatistics = value; }
		}
		
		/// <summary>
		/// Gets the item statistic.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public ItemStatistic GetItemStatistic(ItemStatistic.ItemStatisticType type)
		{
			ItemStatisticRange statisticRange = null;

			itemStatistics.ForEach(item =>
			{
				// With duplicate statistic types the last entry wins.
				if (item.Statistic.StatisticType == type)
				{
					statisticRange = item;
				}
			});

			ItemStatistic itemStatistic = null;
			
			if (statisticRange != null)
			{
				// Cloned before the value is set so the template statistic inside the range stays
				// unchanged.
				itemStatistic = (ItemStatistic)statisticRange.Statistic.Clone();
				itemStatistic.Value = statisticRange.Range.GenerateValue();
				// A new statistic starts full: the current value equals the generated value.
				itemStatistic.CurrentValue = itemStatistic.Value;
			}

			return itemStatistic;
		}

		/// <summary>
		/// Gets or sets the item statistic modifications.
		/// </summary>
		/// <value>
		/// The item statistic modifications.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("ItemStatisticModifications")]
		[XmlArrayItem("Item", typeof(ItemStatisticModifier))]
		public List<ItemStatisticModifier> ItemStatisticModifications
		{
			get { return itemStatisticModifications; }
			set { itemStatisticModifications = value; }
		}

		/// <summary>
		/// Gets the modified item statistic.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public ItemStatistic GetModifiedItemStatistic(ItemStatistic.ItemStatisticType type)
		{
			ItemStatisticModifier modifierRange = null;

			this.itemStatisticModifications.ForEach(item =>
			{
				if (item.StatisticType == type)
				{
					modifierRange = item;
				}
			});

			if (modifierRange == null)
			{
				return null;
			}

			return modifierRange.GenerateModified();
		}


		/// <summary>
		/// Gets or sets the target item statistic modifications.
		/// </summary>
		/// <value>
		/// The target item statistic modifications.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("TargetItemStatisticModifications")]
		[XmlArrayItem("Item", typeof(ItemStatisticModifier))]
		public List<ItemStatisticModifier> TargetItemStatisticModifications
		{
			get { return targetItemStatisticModifications; }
			set { targetItemStatisticModifications = value; }
		}

		/// <summary>
		/// Gets the modified target item statistic.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public ItemStatistic GetModifiedTargetItemStatistic(ItemStatistic.ItemStatisticType type)
		{
			ItemStatisticModifier modifierRange = null;

			targetItemStatisticModifications.ForEach(item =>
			{
				if (item.StatisticType == type)
				{
					modifierRange = item;
				}
			});


			if (modifierRange == null)
			{
				return null;
			}

			return modifierRange.GenerateModified();
		}

		/// <summary>
		/// Gets or sets the character statistic modifications.
		/// </summary>
		/// <value>
		/// The character statistic modifications.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("CharacterStatisticModifications")]
		[XmlArrayItem("Item", typeof(CharacterStatisticModifier))]
		public List<CharacterStatisticModifier> CharacterStatisticModifications
		{
			get { return characterStatisticModifications; }
			set { characterStatisticModifications = value; }
		}

		/// <summary>
		/// Gets the modified character statistic.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public CharacterStatistic GetModifiedCharacterStatistic(CharacterStatistic.CharacterStatisticType type)
		{
			CharacterStatisticModifier modifierRange = null;

			characterStatisticModifications.ForEach(item =>
			{
				if (item.StatisticType == type)
				{
					modifierRange = item;
				}
			});

			if (modifierRange == null)
			{
				return null;
			}

			return modifierRange.GenerateModified();
		}

		/// <summary>
		/// Gets or sets the target character statistic modifications.
		/// </summary>
		/// <value>
		/// The target character statistic modifications.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("TargetCharacterStatisticModifications")]
		[XmlArrayItem("Item", typeof(CharacterStatisticModifier))]
		public List<CharacterStatisticModifier> TargetCharacterStatisticModifications
		{
			get { return targetCharacterStatisticModifications; }
			set { targetCharacterStatisticModifications = value; }
		}

		/// <summary>
		/// Gets the modified target character statistic.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public CharacterStatistic GetModifiedTargetCharacterStatistic(CharacterStatistic.CharacterStatisticType type)
		{
			CharacterStatisticModifier modifierRange = null;

			targetCharacterStatisticModifications.ForEach(item =>
			{
				if (item.StatisticType == type)
				{
					modifierRange = item;
				}
			});

			if (modifierRange == null)
			{
				return null;
			}

			return modifierRange.GenerateModified();
		}

		/// <summary>
		/// Gets or sets the character qualifications.
		/// </summary>
		/// <value>
		/// The character qualifications.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("CharacterQualifications")]
		[XmlArrayItem("Item", typeof(AssetQualifier))]
		public List<AssetQualifier> CharacterQualifications
		{
			get { return characterQualifications; }
			set { characterQualifications = value; }
		}

		/// <summary>
		/// Gets or sets the preset speed.
		/// </summary>
		/// <value>
		/// The preset speed.
		/// </value>
		[ContentSerializer(Optional = true)]
		public int PresetSpeed
		{
			get { return presetSpeed; }
			set { presetSpeed = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether [auto reverse preset].
		/// </summary>
		/// <value>
		///   <c>true</c> if [auto reverse preset]; otherwise, <c>false</c>.
		/// </value>
		[ContentSerializer(Optional = true)]
		public bool AutoReversePreset
		{
			get { return autoReversePreset; }
			set { autoReversePreset = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether [repeat preset].
		/// </summary>
		/// <value>
		///   <c>true</c> if [repeat preset]; otherwise, <c>false</c>.
		/// </value>
		[ContentSerializer(Optional = true)]
		public bool RepeatPreset
		{
			get { return repeatPreset; }
			set { repeatPreset = value; }
		}

		/// <summary>
		/// Gets or sets the preset movements.
		/// </summary>
		/// <value>
		/// The preset movements.
		/// </value>
		[ContentSerializer(Optional = true)]
		[XmlArray("PresetMovements")]
		[XmlArrayItem("Item", typeof(BaseMovement))]
		public List<BaseMovement> PresetMovements
		{
			get { return presetMovements; }
			set { presetMovements = value; }
		}

		/// <summary>
		/// Numeric values are stored in content, so existing numbers must not change.
		/// </summary>
		public enum ItemUsage
		{
			Anytime			= 0,
			GamePlay		= 1,
			Encounter		= 2,
			Collectable		= 3,
			Training		= 4
		}

		/// <summary>
		/// Values are persisted as numbers; 14 is unassigned, and a new intent needs an unused
		/// number.
		/// </summary>
		public enum ItemIntent
		{
			None			= 0,
			Weapon			= 1,
			Magic			= 2,
			Lure			= 3,
			Distract		= 4,
			Interfere		= 5,
			Block			= 6,
			Cure			= 7,
			Behavior		= 8,
			Knowledge		= 9,
			Recognition		= 10,
			Achievement		= 11,
			Notice			= 12,
			Target			= 13,
			Fix				= 15,
			Unlockable		= 16,
			Tap				= 17,
			Source			= 18,
			Container		= 19,
			Slot			= 20,
			Projectile		= 21,
			Reclaimer		= 22,
			Claim			= 23,
			Capture			= 24,
			Mix				= 25,
			Enhancer		= 26,
			Transport		= 27,
			Wind			= 28,
			Portal			= 29,
			Award			= 30,
			Special			= 99
		}

	}
}
