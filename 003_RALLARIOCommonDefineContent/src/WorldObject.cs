namespace RALLARIO.Common.Define.Content
{
	using Microsoft.Xna.Framework;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Abstract base for named objects placed in the world, each with a four-component coordinate
	/// and facing direction that are optional in content.
	/// </summary>
	public abstract class WorldObject : ContentObject
	{
		/// <summary>
		/// The name
		/// </summary>
		private string name;

		/// <summary>
		/// The coordinate
		/// </summary>
		private Vector4 coordinate;

		/// <summary>
		/// The direction
		/// </summary>
		private Vector4 direction;

		/// <summary>
		/// Gets or sets the name.
		/// </summary>
		/// <value>
		/// The name.
		/// </value>
		[ContentSerializer(Optional = true)]
		public string Name
		{
			get { return name; }
			set { name = value; }
		}

        /// <summary>
        /// Gets or sets the coordinate.
        /// </summary>
        /// <value>
        /// The coordinate.
        /// </value>
        [ContentSerializer(Optional = true)]
		public Vector4 Coordinate
		{
			get { return coordinate; }
			set { coordinate = value; }
		}

        /// <summary>
        /// Gets or sets the face direction.
        /// </summary>
        /// <value>
        /// The face direction.
        /// </value>
        [ContentSerializer(Optional = true)]
		public Vector4 FaceDirection
		{
			get { return direction; }
			set { direction = value; }
		}
	}
}
