namespace RALLARIO.Common.Define.Content
{
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Ranged definition of a character statistic; the convenience properties below write through
	/// to Statistic, Range and Influence and are never serialized themselves.
	/// </summary>
	public class CharacterStatisticRange
	{
		/// <summary>
		/// The statistic
		/// </summary>
		private CharacterStatistic statistic = new CharacterStatistic();

		/// <summary>
		/// The range
		/// </summary>
		public Int32Range Range = new Int32Range();

		/// <summary>
		/// The influence
		/// </summary>
		[ContentSerializer(Optional = true)]
		public Int32Range Influence = new Int32Range();
		
		/// <summary>
		/// Gets or sets the statistic.
		/// </summary>
		/// <value>
		/// The statistic.
		/// </value>
		public CharacterStatistic Statistic
		{
			get { return statistic; }
			set { statistic = value; }
		}

		/// <summary>
		/// Gets or sets the type of the statistic.
		/// </summary>
		/// <value>
		/// The type of the statistic.
		/// </value>
		[XmlIgnore]
		[ContentSerializerIgnore]
		public CharacterStatistic.CharacterStatisticType StatisticType
		{
			// Reads and writes the contained statistic, so setting this changes a shared Statistic
			// object if one was assigned from elsewhere.
			get { return statistic.StatisticType; }
			set { statistic.StatisticType = value; }
		}

		/// <summary>
		/// Gets or sets the combine method.
		/// </summary>
		/// <value>
		/// The combine method.
		/// </value>
		[ContentSerializerIgnore]
		[XmlIgnore]
		public CharacterStatistic.CombineStrategy CombineMethod
		{
			get { return statistic.CombineMethod; }
			set { statistic.CombineMethod = value; }
		}

		/// <summary>
		/// Gets or sets the maximum value of the combine.
		/// </summary>
		/// <value>
		/// The maximum value of the combine.
		/// </value>
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int MaxCombineValue
		{
			get { return statistic.MaxCombineValue; }
			set { statistic.MaxCombineValue = value; }
		}


		/// <summary>
		/// Gets or sets the range minimum.
		/// </summary>
		/// <value>
		/// The range minimum.
		/// </value>
		[ContentSerializerIgnore]
		[XmlIgnore]
		public int RangeMin
		{
			// Shortcut for editors and tools; it is kept out of both serializers so the value is
			// stored only once, inside Range.
			get
			{
				return this.Range.Minimum;
			}
			set
			{
				this.Range.Minimum = value;
			}
		}

		/// <summary>
		/// Gets or sets the range maximum.
		/// </summary>
		/// <value>
		/// The range maximum.
		/// </value>
		[ContentSerializerIgnore]
		[XmlIgnore]
		public int RangeMax
		{
			get
			{
				return this.Range.Maximum;
			}
			set
			{
				this.Range.Maximum = value;
			}
		}

		/// <summary>
		/// Gets or sets the influence minimum.
		/// </summary>
		/// <value>
		/// The influence minimum.
		/// </value>
		[ContentSerializerIgnore]
		[XmlIgnore]
		public int InfluenceMin
		{
			get
			{
				return this.Influence.Minimum;
			}
			set
			{
				this.Influence.Minimum = value;
			}
		}

		/// <summary>
		/// Gets or sets the influence maximum.
		/// </summary>
		/// <value>
		/// The influence maximum.
		/// </value>
		[ContentSerializerIgnore]
		[XmlIgnore]
		public int InfluenceMax
		{
			get
			{
				return this.Influence.Maximum;
			}
			set
			{
				this.Influence.Maximum = value;
			}
		}
	}
}
