namespace RALLARIO.Common.Define.Content
{
	using System;
	using System.Text;
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Character statistic whose full Value is paired with a runtime RemainingValue; RemainingValue
	/// is never serialized.
	/// </summary>
	public class CharacterStatistic
	{
		/// <summary>
		/// The statistic type
		/// </summary>
		private CharacterStatisticType statisticType;

		/// <summary>
		/// The value
		/// </summary>
		[ContentSerializer(Optional = true)]
		public int Value;

		/// <summary>
		/// Some data associated with this character statistic
		/// </summary>
		[ContentSerializer(Optional = true)]
		public string Data;

		/// <summary>
		/// The combine strategy
		/// </summary>
		protected CombineStrategy combineStrategy;

		/// <summary>
		/// The maximum combine value
		/// </summary>
		[ContentSerializer(Optional = true)]
		public int MaxCombineValue;

		/// <summary>
		/// The remaining value
		/// </summary>
		[XmlIgnore]
		[ContentSerializerIgnore]
		public int RemainingValue;

		/// <summary>
		/// Gets or sets the type of the statistic.
		/// </summary>
		/// <value>
		/// The type of the statistic.
		/// </value>
		public CharacterStatisticType StatisticType
		{
			get { return statisticType; }
			set { statisticType = value; }
		}

		/// <summary>
		/// Gets or sets the combine method.
		/// </summary>
		/// <value>
		/// The combine method.
		/// </value>
		[ContentSerializer(Optional = true)]
		public CombineStrategy CombineMethod
		{
			get { return combineStrategy; }
			set { combineStrategy = value; }
		}

		/// <summary>
		/// Gets a value indicating whether this instance is zero.
		/// </summary>
		/// <value>
		/// <c>true</c> if this instance is zero; otherwise, <c>false</c>.
		/// </value>
		[XmlIgnore]
		[ContentSerializerIgnore]
		public bool IsZero
		{
			get
			{
				return this.Value == 0;
			}
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CharacterStatistic"/> class.
		/// </summary>
		public CharacterStatistic()
		{
			this.MaxCombineValue = 0;
			this.RemainingValue = 0;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CharacterStatistic"/> class.
		/// </summary>
		/// <param name="statisticType">Type of the statistic.</param>
		/// <param name="value">The value.</param>
		public CharacterStatistic(CharacterStatisticType statisticType, int value)
			: this()
		{
			this.statisticType = statisticType;
			this.Value = value;

			// A new statistic starts with its remaining value equal to its full value.
			this.RemainingValue = value;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CharacterStatistic"/> class.
		/// </summary>
		/// <param name="statisticType">Type of the statistic.</param>
		/// <param name="value">The value.</param>
		/// <param name="remainingValue">The remaining value.</param>
		public CharacterStatistic(CharacterStatisticType statisticType, int value, int remainingValue)
			: this(statisticType, value)
		{
			this.RemainingValue = remainingValue;
		}

		/// <summary>
		/// Adds the specified value1.
		/// </summary>
		/// <param name="value1">The value1.</param>
		/// <param name="value2">The value2.</param>
		/// <returns></returns>
		public static CharacterStatistic Add(CharacterStatistic value1, CharacterStatistic value2)
		{
			CharacterStatistic result = null;

			if (value1 != null && value2 != null)
			{
				result = (CharacterStatistic)value1.Clone();

				if (value1.statisticType == value2.statisticType)
				{
					// The larger cap of the two applies; for example, caps 0 and 10 with remaining
					// values 6 and 7 give min(13, 10) = 10.
					if (value1.MaxCombineValue > 0 || value2.MaxCombineValue > 0)
					{
						// choose the minimum of that combined value and the maximum combine value
						int maxCombineValue = Math.Max(value1.MaxCombineValue, value2.MaxCombineValue);
						result.RemainingValue = (value1.RemainingValue + value2.RemainingValue) < maxCombineValue ? (value1.RemainingValue + value2.RemainingValue) : maxCombineValue;
					}
					else
					{
						// just add them
						result.RemainingValue = value1.RemainingValue + value2.RemainingValue;
					}
				}
				else
				{
					throw new Exception("Both values provided must be of the same StatisticType");
				}
			}
			else if (value1 != null)
			{
				result = (CharacterStatistic)value1.Clone();
			}
			else if (value2 != null)
			{
				result = (CharacterStatistic)value2.Clone();
			}

			return result;
		}

		public static CharacterStatistic operator +(CharacterStatistic value1, CharacterStatistic value2)
		{
			return CharacterStatistic.Add(value1, value2);
		}

		/// <summary>
		/// Subtracts the specified value1.
		/// </summary>
		/// <param name="value1">The value1.</param>
		/// <param name="value2">The value2.</param>
		/// <returns></returns>
		/// <exception cref="System.Exception">Both values provided must be of the same StatisticType</exception>
		public static CharacterStatistic Subtract(CharacterStatistic value1, CharacterStatistic value2)
		{
			CharacterStatistic result = null;

			if (value1.statisticType == value2.statisticType)
			{
				result = new CharacterStatistic(value1.statisticType, value1.Value - value2.Value);
			}
			else
			{
				throw new Exception("Both values provided must be of the same StatisticType");
			}

			return result;
		}

		public static CharacterStatistic operator -(CharacterStatistic value1, CharacterStatistic value2)
		{
			return CharacterStatistic.Subtract(value1, value2);
		}


		/// <summary>
		/// Applies the minimum.
		/// </summary>
		/// <param name="minimumValue">The minimum value.</param>
		public void ApplyMinimum(CharacterStatistic minimumValue)
		{
			this.Value = Math.Max(this.Value, minimumValue.Value);
		}

		/// <summary>
		/// Applies the maximum.
		/// </summary>
		/// <param name="maximumValue">The maximum value.</param>
		public void ApplyMaximum(CharacterStatistic maximumValue)
		{
			this.Value = Math.Min(this.Value, maximumValue.Value);
		}

		/// <summary>
		/// Returns a <see cref="System.String" /> that represents this instance.
		/// </summary>
		/// <returns>
		/// A <see cref="System.String" /> that represents this instance.
		/// </returns>
		public override string ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append(this.StatisticType.ToString() + ":");
			// Produces text such as "Energy:3\5", with the remaining value before the full value.
			sb.Append(this.RemainingValue.ToString() + "\\" + this.Value.ToString());
			return sb.ToString();
		}

		/// <summary>
		/// Gets the modifier string.
		/// </summary>
		/// <returns></returns>
		public string GetModifierString()
		{
			StringBuilder sb = new StringBuilder();

			// Zero-valued statistics give an empty string so they can be omitted from modifier
			// lists.
			if (this.Value != 0)
			{
				sb.Append(this.StatisticType.ToString() + ":");
				sb.Append(this.Value.ToString());
			}

			return sb.ToString();
		}

		/// <summary>
		/// Clones this instance.
		/// </summary>
		/// <returns></returns>
		public object Clone()
		{
			// Copies everything except Data, which is left null.
			return new CharacterStatistic { StatisticType = this.StatisticType,  Value = this.Value, CombineMethod = this.CombineMethod, MaxCombineValue = this.MaxCombineValue, RemainingValue = this.RemainingValue };
		}

		/// <summary>
		/// Numeric values are persisted; keep them stable.
		/// </summary>
		public enum CharacterStatisticType
		{
			None			= 0,
			Energy			= 1,
			Experience		= 2,
			Knowlege		= 3,
			Points			= 4,
			Value			= 5,
			Level			= 6,
			Speed			= 7,
			Flight			= 8,
			Durability		= 9,
			Special			= 99
		}

		public enum CombineStrategy
		{
			None			= 0,
			Add				= 1,
			Average			= 2,
			Highest			= 3,
			Lowest			= 4,
			Blend			= 5
		}
	}
}
