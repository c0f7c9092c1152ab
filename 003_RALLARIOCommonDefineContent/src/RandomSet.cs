namespace RALLARIO.Common.Define.Content
{
	using System.Collections.Generic;
	using Microsoft.Xna.Framework;
	using Microsoft.Xna.Framework.Graphics;

	/// <summary>
	/// Named reward set whose weighted items are chosen from while the active and challenge ranges
	/// apply.
	/// </summary>
	public class RandomSet
	{
		private string name;
		private string description;
		private int probability;

		private Int32Range activeRange;

		private Int32Range challengeRange;

		/// <summary>
		/// Starts as an empty list so callers can add items without a null check, unless the setter
		/// replaces it with null.
		/// </summary>
		private List<WeightedContentCount> items = new List<WeightedContentCount>();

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
		/// Gets or sets the probability.
		/// </summary>
		/// <value>
		/// The probability.
		/// </value>
		public int Probability
		{
			get { return probability; }
			set { probability = value; }
		}

		/// <summary>
		/// Gets or sets the active range.
		/// </summary>
		/// <value>
		/// The active range.
		/// </value>
		public Int32Range ActiveRange
		{
			get { return activeRange; }
			set { activeRange = value; }
		}

		/// <summary>
		/// Gets or sets the challenge range.
		/// </summary>
		/// <value>
		/// The challenge range.
		/// </value>
		public Int32Range ChallengeRange
		{
			get { return challengeRange; }
			set { challengeRange = value; }
		}

		/// <summary>
		/// Gets or sets the items.
		/// </summary>
		/// <value>
		/// The items.
		/// </value>
		public List<WeightedContentCount> Items
		{
			get { return items; }
			set { items = value; }
		}

		/// <summary>
		/// Draws the icon.
		/// </summary>
		/// <param name="spriteBatch">The sprite batch.</param>
		/// <param name="position">The position.</param>
		public virtual void DrawIcon(SpriteBatch spriteBatch, Vector2 position)
		{
		}

		/// <summary>
		/// Draws the description.
		/// </summary>
		/// <param name="spriteBatch">The sprite batch.</param>
		/// <param name="spriteFont">The sprite font.</param>
		/// <param name="color">The color.</param>
		/// <param name="position">The position.</param>
		/// <param name="maximumCharactersPerLine">The maximum characters per line.</param>
		/// <param name="maximumLines">The maximum lines.</param>
		public virtual void DrawDescription(SpriteBatch spriteBatch, SpriteFont spriteFont, Color color, Vector2 position, int maximumCharactersPerLine, int maximumLines)
		{
		}
	}
}
