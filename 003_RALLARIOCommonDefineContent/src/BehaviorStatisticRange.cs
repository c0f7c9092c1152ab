namespace RALLARIO.Common.Define.Content
{
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Ranged behaviour statistic; XML order puts BehaviorType before Range.
	/// </summary>
	public class BehaviorStatisticRange
	{
		/// <summary>
		/// The behavior type
		/// </summary>
		private BehaviorStatistic.BehaviorStatisticType behaviorType;

		/// <summary>
		/// The range
		/// </summary>
		[XmlElement(Order = 1)]
		public Int32Range Range = new Int32Range();

		/// <summary>
		/// The influence
		/// </summary>
		[XmlIgnore]
		[ContentSerializer(Optional = true)]
		public Int32Range Influence = new Int32Range();

		/// <summary>
		/// Gets or sets the type of the behavior.
		/// </summary>
		/// <value>
		/// The type of the behavior.
		/// </value>
		[XmlElement("BehaviorType", Order = 0)]
		public BehaviorStatistic.BehaviorStatisticType BehaviorType
		{
			get
			{
				return this.behaviorType;
			}
			set
			{
				this.behaviorType = value;
			}
		}

		/// <summary>
		/// Gets or sets the range minimum.
		/// </summary>
		/// <value>
		/// The range minimum.
		/// </value>
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int RangeMin
		{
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
		[XmlIgnore]
		[ContentSerializerIgnore]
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
