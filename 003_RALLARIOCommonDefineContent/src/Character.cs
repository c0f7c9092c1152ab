using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
 
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// Base Class for all Character content.
    /// This is a serializable class.
    /// </summary>
	public class CharacterContent : WorldObject
	{
		protected string characterDefinitionContentName = null;
		protected CharacterDefinition characterDefinition = null;
		protected int experience = 0;

		/// <summary>
		/// Map position and direction are runtime state and are ignored by both serializers.
		/// </summary>
		private Point mapPosition;
		private Direction direction;
		private AnimatingSpriteContent idleSprite = null;       // Idle Animation
		private AnimatingSpriteContent walkSprite = null;       // Walk Animation
		private AnimatingSpriteContent actionSprite = null;     // Action Animation
		private AnimatingSpriteContent actionOverlaySprite = null;	// Action Overlay Animation (the colored blocks that pop up under some characters)
		protected AnimatingSpriteContent eatSprite = null;       // Eat Animation
		protected AnimatingSpriteContent sleepSprite = null;       // Sleep Animation
		protected AnimatingSpriteContent destroySprite = null;	 // Destroy Animation

		private Texture2D shadowTexture = null;					// Shadow Texture (Object loadable instead of animation)
		protected int characterLevel = 1;
		/// <summary>
		/// Only read through IsMaximumCharacterLevel; subclasses can change the cap through the
		/// protected property.
		/// </summary>
		private int maxCharacterLevel = 99;

		protected int height = 2;

		// Bounding
		protected Rectangle bounding = Rectangle.Empty;     // The outer boundaries of the content
		protected Rectangle impactBounding = Rectangle.Empty;     // The impact boundaries of the content

		private string activePortraitTextureName = null;        // Asset Name of portrait that will be used if the character is an active participant
		private Texture2D activePortraitTexture = null;			// Active Portrait Texture

		private string introCueName = null;						// The cue name used when the character is fading in
		private string attackCueName = null;					// The cue name used when the character is attacking

		#region Properties

		/// <summary>
		/// CharacterDefintion Asset Name
		/// </summary>
		public string CharacterDefinitionContentName
		{
			get { return characterDefinitionContentName; }
			set { characterDefinitionContentName = value; }
		}

        /// <summary>
        /// CharacterDefinition
        /// </summary>
		[ContentSerializerIgnore]
        [XmlIgnore]
		public CharacterDefinition Definition
		{
			get { return characterDefinition; }
			set { characterDefinition = value; }
		}

        /// <summary>
        /// Current level of this character
        /// </summary>
		public int CharacterLevel
		{
			get { return characterLevel; }
			set { characterLevel = value; }
		}

        /// <summary>
        /// The most powerful this character can become
        /// </summary>
        protected int MaxCharacterLevel
        {
            get { return maxCharacterLevel; }
            set { maxCharacterLevel = value; }
        }

        /// <summary>
        /// Whether this character is most powerful it can be
        /// </summary>
        [XmlIgnore]
        public bool IsMaximumCharacterLevel
        {
            // Uses >=, so a level set above the cap still counts as maximum.
            get { return characterLevel >= MaxCharacterLevel; }
        }

        /// <summary>
        /// Experience
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
		public int Experience
		{
			get { return experience; }
			set { experience = value; }
		}

        /// <summary>
        /// Amount of experience needed in order to reach the next level
        /// </summary>
        [XmlIgnore]
        public int ExperienceForNextLevel
        {
            get {
                // Fixed at 100 regardless of level or experience.
                return 100;
            }
        }

		[XmlIgnore]
        [ContentSerializerIgnore]
		public Point MapPosition
		{
			get { return mapPosition; }
			set { mapPosition = value; }
		}
		[XmlIgnore]
        [ContentSerializerIgnore]
		public Direction Direction
		{
			get { return direction; }
			set { direction = value; }
		}

        /// <summary>
        /// Height of Character (determines how high off the ground when walking)
        /// </summary>
		[ContentSerializer(Optional = true)]
		public virtual int Height
		{
			get { return height; }
			set { height = value; }
		}

		/// <summary>
		/// The outer boundary of the character, in character space
		/// </summary>
		[ContentSerializer(Optional = true)]
		public virtual Rectangle Bounding
		{
			get { return bounding; }
			set { bounding = value; }
		}

		/// <summary>
		/// The impact boundary of the character, 
		/// this works off the regular bounding box for tiles being a flat object,
		/// or the model size
		/// </summary>
		[ContentSerializer(Optional = true)]
		public virtual Rectangle ImpactBounding
		{
			get { return impactBounding; }
			set { impactBounding = value; }
		}

		#endregion

		#region Content

        /// <summary>
        /// Idle Sprite Animation
        /// </summary>
		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent IdleSprite
		{
			get { return idleSprite; }
			set { idleSprite = value; }
		}

        /// <summary>
        /// Walking Sprite Animation (For Characters that are Sprites)
        /// </summary>
		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent WalkSprite
		{
			get { return walkSprite; }
			set { walkSprite = value; }
		}

        /// <summary>
        /// Action Sprite Animation (if not walking)
        /// </summary>
		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent ActionSprite
		{
			get { return actionSprite; }
			set { actionSprite = value; }
		}
		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent ActionOverlaySprite
		{
			get { return actionOverlaySprite; }
			set { actionOverlaySprite = value; }
		}

		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent EatSprite
		{
			get { return eatSprite; }
			set { eatSprite = value; }
		}

		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent SleepSprite
		{
			get { return sleepSprite; }
			set { sleepSprite = value; }
		}

		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent DestroySprite
		{
			get { return destroySprite; }
			set { destroySprite = value; }
		}

		[XmlIgnore]
        [ContentSerializerIgnore]
		public Texture2D ShadowTexture
		{
			get { return shadowTexture; }
			set { this.shadowTexture = value; }
		}

		/// <summary>
		/// How long to show each frame of the idle animation 
		/// </summary>
		[XmlIgnore]
        [ContentSerializerIgnore]
		public int IdleAnimationInterval
		{
			get
			{
				// A missing sprite reads as interval 0, and setting an interval on a missing
				// sprite is silently dropped rather than creating one.
				if (idleSprite != null)
				{
					return idleSprite.Interval;
				}
				else
					return 0;
			}

			set
			{
				if (idleSprite != null)
					idleSprite.Interval = value;
			}
		}

		/// <summary>
		/// How long to show each frame of the walk animation  
		/// </summary>
		[XmlIgnore]
        [ContentSerializerIgnore]
		public int WalkAnimationInterval
		{
			get
			{
				if (walkSprite != null)
				{
					return walkSprite.Interval;
				}
				else
					return 0;
			}

			set
			{
				if (walkSprite != null)
					walkSprite.Interval = value;
			}
		}

		/// <summary>
		/// How long to show each frame of the action animation, if applicable 
		/// </summary>
		[XmlIgnore]
        [ContentSerializerIgnore]
		public int ActionAnimationInterval
		{
			get
			{
				if (actionSprite != null)
				{
					return actionSprite.Interval;
				}
				else
					return 0;
			}

			set
			{
				if (actionSprite != null)
					actionSprite.Interval = value;
			}
		}

		/// <summary>
		/// How long to show each frame of the eat animation, if applicable 
		/// </summary>
		[XmlIgnore]
        [ContentSerializerIgnore]
		public int EatAnimationInterval
		{
			get
			{
				if (eatSprite != null)
				{
					return eatSprite.Interval;
				}
				else
					return 0;
			}

			set
			{
				if (eatSprite != null)
					eatSprite.Interval = value;
			}
		}

		/// <summary>
		/// How long to show each frame of the sleep animation, if applicable 
		/// </summary>
		[XmlIgnore]
        [ContentSerializerIgnore]
		public int SleepAnimationInterval
		{
			get
			{
				if (sleepSprite != null)
				{
					return sleepSprite.Interval;
				}
				else
					return 0;
			}

			set
			{
				if (sleepSprite != null)
					sleepSprite.Interval = value;
			}
		}
		#endregion

		#region Portrait Content

		/// <summary>
		/// Texture for this character (Shown when they're active participants)
		/// </summary>
		public string ActivePortraitTextureName
		{
			get { return activePortraitTextureName; }
			set { activePortraitTextureName = value; }
		}
		[XmlIgnore]
        [ContentSerializerIgnore]
		public Texture2D ActivePortraitTexture
		{
			get { return activePortraitTexture; }
			set { this.activePortraitTexture = value; }
		}

		#endregion

		#region Cue Content

		public string IntroCueName
		{
			get { return introCueName; }
			set { introCueName = value; }
		}

		public string AttackCueName
		{
			get { return attackCueName; }
			set { attackCueName = value; }
		}

		#endregion

		/// <summary>
		/// Resets Various Level related variables
		/// </summary>
		public virtual void Resume()
		{
		}

		/// <summary>
		/// Serializes Persistent Information
		/// </summary>
		/// <param name="xmlWriter">Save to this XmlWriter</param>
		public virtual void Save(XmlWriter xmlWriter)
		{
			// The runtime type name, not the declared one, is written so a subclass can be
			// identified when the element is read back.
			string type = this.GetType().ToString();
			xmlWriter.WriteAttributeString("type", type);
			xmlWriter.WriteAttributeString("name", this.Name);
		}

		/// <summary>
		/// Deserializes Object
		/// </summary>
		/// <param name="xmlReader">Read from this XmlReader</param>
		public virtual void Load(XmlReader xmlReader)
		{
			// MoveToAttribute leaves the reader where it was when the attribute is absent, so if
			// "name" is missing Value comes from the previous position. The "defn" move has no
			// effect on what is read, because the "name" move follows it.
			xmlReader.MoveToAttribute("defn");
			xmlReader.MoveToAttribute("name");

			this.Name = xmlReader.Value;
		}
	}

	/// <summary>
	/// Content Class for Opponents
	/// </summary>
	public class OpponentContent : CharacterContent
	{
		// Opponent Specific Statistics
		private int flockingAffinity = 0;
		private int enticementLevel = 0;
		private int attentionSpan = 0;

		// Player (Mostly - some are good npcs) Statistics
		private int aggressionLevel = 0;
		private int greedLevel = 0;

		/// <summary>
		/// These opponent statistics are excluded from compiled content, so they default to 0 after
		/// loading and must be set at runtime.
		/// </summary>
		[ContentSerializerIgnore]
		public int FlockingAffinity
		{
			get { return flockingAffinity; }
			set { flockingAffinity = value; }
		}

		[ContentSerializerIgnore]
		public int EnticementLevel
		{
			get { return enticementLevel; }
			set { enticementLevel = value; }
		}

		[ContentSerializerIgnore]
		public int AttentionSpan
		{
			get { return attentionSpan; }
			set { attentionSpan = value; }
		}

		[ContentSerializerIgnore]
		public int AggressionLevel
		{
			get { return aggressionLevel; }
			set { aggressionLevel = value; }
		}

		[ContentSerializerIgnore]
		public int GreedLevel
		{
			get { return greedLevel; }
			set { greedLevel = value; }
		}

        /// <summary>
        /// Resets Level/Experience/etc.
        /// </summary>
        public override void Resume()
        {
        }

		/// <summary>
		/// Serializes Persistent Information
		/// </summary>
		/// <param name="xmlWriter">Save to this XmlWriter</param>
		public override void Save(XmlWriter xmlWriter)
		{
			// Only the base type and name attributes are saved; none of the opponent statistics
			// persist.
			base.Save(xmlWriter);
		}

		/// <summary>
		/// Deserializes Object
		/// </summary>
		/// <param name="xmlReader">Read from this XmlReader</param>
		public override void Load(XmlReader xmlReader)
		{
			base.Load(xmlReader);
		}
	}

	/// <summary>
	/// Statistic Modifier for Characters
	/// </summary>
	public class CharacterStatisticModifier
	{
		private CharacterStatistic.CharacterStatisticType statisticType = CharacterStatistic.CharacterStatisticType.None;
		private CharacterModifier.CharacterModifierTrigger trigger = CharacterModifier.CharacterModifierTrigger.None;

		/// <summary>
		/// Unlike ItemStatisticModifier, every range here is initialized, so none of the ranges
		/// start unset.
		/// </summary>
		[ContentSerializer(Optional = true)]
		public Int32Range ModifyRange = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range Frequency = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range Duration = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range DistanceRange = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range AppliedCountRange = new Int32Range();
		[ContentSerializer(Optional = true)]
		public Int32Range AffectLifetime = new Int32Range();

		[ContentSerializer(Optional = true)]
		public List<AssetQualifier> Restrictions = null;

		public CharacterStatistic.CharacterStatisticType StatisticType
		{
			get { return statisticType; }
			set { statisticType = value; }
		}

		[ContentSerializer(Optional = true)]
		public CharacterModifier.CharacterModifierTrigger Trigger
		{
			get { return trigger; }
			set { trigger = value; }
		}

		#region Range Properties
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
        public int DistanceMin
		{
			get
			{
				return DistanceRange.Minimum;
			}
			set
			{
				DistanceRange.Minimum = value;
			}
		}
		[ContentSerializerIgnore]
        [XmlIgnore]
        public int DistanceMax
		{
			get
			{
				return DistanceRange.Maximum;
			}
			set
			{
				DistanceRange.Maximum = value;
			}
		}
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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
		[ContentSerializerIgnore]
        [XmlIgnore]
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

		public CharacterStatistic GenerateModified()
		{
			return GenerateModified(null);
		}

		/// <summary>
		/// Generate Modified value from the statistic
		/// </summary>
		/// <returns>A modified value from this Modifier</returns>
		public CharacterStatistic GenerateModified(Random random)
		{
			if (random == null)
			{
				random = new Random();
			}
			// A null generator is replaced by a fresh Random each call; see the same rule on
			// ItemStatisticModifier.
			CharacterStatistic stat = new CharacterStatistic(this.statisticType, this.ModifyRange.GenerateValue(random));
			return stat;
		}

		#endregion

		#region Misc.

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
			// A range of 0..0 yields an empty string, so modifiers with no effect can be left out
			// of displayed lists.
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
		/// Only ModifyRange is carried over; type, trigger and the other ranges of the result are
		/// defaults.
		/// </summary>
		public static CharacterStatisticModifier Add(CharacterStatisticModifier value1, CharacterStatistic value2)
		{
			CharacterStatisticModifier stat = new CharacterStatisticModifier();
			stat.ModifyRange = value1.ModifyRange + value2.Value;
			return stat;
		}

		public static CharacterStatisticModifier operator +(CharacterStatisticModifier value1, CharacterStatistic value2) { return Add(value1, value2); }

		#endregion
	}
}
