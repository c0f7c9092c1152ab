namespace RALLARIO.Common.Define.Content
{
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Movement from a start coordinate on one map to an end coordinate, optionally followed by a
	/// ranged delay.
	/// </summary>
	public class BaseSegment
	{
		public enum MovementStrategy
		{
			None		= 0,
			Step		= 1,
			Dynamic		= 2
		}

		/// <summary>
		/// The movement strategy
		/// </summary>
		protected MovementStrategy strategy;

		/// <summary>
		/// The start map
		/// </summary>
		protected string startMapName;

		/// <summary>
		/// The start coordinates
		/// </summary>
		protected Vector4 startCoordinate = Vector4.Zero;

		/// <summary>
		/// The end map
		/// </summary>
		protected string endMapName;

		/// <summary>
		/// The end coordinates
		/// </summary>
		protected Vector4 endCoordinate = Vector4.Zero;

		/// <summary>
		/// The end delay
		/// </summary>
		protected Int32Range endDelay;

		/// <summary>
		/// Gets or sets the strategy.
		/// </summary>
		/// <value>
		/// The strategy.
		/// </value>
		public MovementStrategy Strategy
		{
			get { return strategy; }
			set { strategy = value; }
		}

		/// <summary>
		/// Gets or sets the name of the start map.
		/// </summary>
		/// <value>
		/// The name of the start map.
		/// </value>
		public string StartMapName
		{
			get { return startMapName; }
			set { startMapName = value; }
		}

		/// <summary>
		/// Gets or sets the start coordinates.
		/// </summary>
		/// <value>
		/// The start coordinates.
		/// </value>
		public Vector4 StartCoordinate
		{
			get { return startCoordinate; }
			set { startCoordinate = value; }
		}

		/// <summary>
		/// Gets or sets the name of the end map.
		/// </summary>
		/// <value>
		/// The name of the end map.
		/// </value>
		public string EndMapName
		{
			get { return endMapName; }
			set { endMapName = value; }
		}

		/// <summary>
		/// Gets or sets the end coordinates.
		/// </summary>
		/// <value>
		/// The end coordinates.
		/// </value>
		public Vector4 EndCoordinate
		{
			get { return endCoordinate; }
			set { endCoordinate = value; }
		}

		/// <summary>
		/// Gets or sets the end delay.
		/// </summary>
		/// <value>
		/// The end delay.
		/// </value>
		[ContentSerializer(Optional = true)]
		public Int32Range EndDelay
		{
			get { return endDelay; }
			set { endDelay = value; }
		}

		/// <summary>
		/// Calculates the step speed.
		/// </summary>
		/// <param name="steps">The steps.</param>
		/// <returns></returns>
		public Vector3 CalculateStepSpeed(int steps)
		{
			Vector3 result = Vector3.Zero;

			// Only X, Y and Z are used; W is ignored.
			Vector3 distanceInXYZ = new Vector3(this.calculateDistance(this.startCoordinate.X, this.endCoordinate.X), this.calculateDistance(this.startCoordinate.Y, this.endCoordinate.Y), this.calculateDistance(this.startCoordinate.Z, this.endCoordinate.Z));

			result = new Vector3(distanceInXYZ.X / steps, distanceInXYZ.Y / steps, distanceInXYZ.Z / steps);

			Vector3.SmoothStep(new Vector3(this.startCoordinate.X, this.startCoordinate.Y, this.startCoordinate.Z), new Vector3(this.endCoordinate.X, this.endCoordinate.Y, this.endCoordinate.Z), steps);

			return result;
		}

		/// <summary>
		/// Calculates the distance.
		/// </summary>
		/// <param name="startPos">The start position.</param>
		/// <param name="endPos">The end position.</param>
		/// <returns></returns>
		private float calculateDistance(float startPos, float endPos)
		{
			float result = 0;

			Vector2 start = new Vector2(startPos, 0);
			Vector2 end = new Vector2(endPos, 0);

			result = Vector2.Distance(start, end);

			return result;
		}
	}
}
