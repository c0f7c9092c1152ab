namespace RALLARIO.Common.Define.Content.Movements
{
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework;

	/// <summary>
	/// Capture route given as an origin plus a list of offsets; Offsets is null until it is
	/// assigned or loaded.
	/// </summary>
	public class CapturePath
	{
		/// <summary>
		/// The origin
		/// </summary>
		protected Vector2 _origin;

		/// <summary>
		/// The offsets
		/// </summary>
		protected List<CaptureOffset> _offsets;

		/// <summary>
		/// Gets or sets the origin.
		/// </summary>
		/// <value>
		/// The origin.
		/// </value>
		public Vector2 Origin
		{
			get { return _origin; }
			set { _origin = value; }
		}

		/// <summary>
		/// Gets or sets the offsets.
		/// </summary>
		/// <value>
		/// The offsets.
		/// </value>
		[XmlArray("Offsets")]
		[XmlArrayItem("Item", typeof(CaptureOffset))]
		public List<CaptureOffset> Offsets
		{
			get { return _offsets; }
			set { _offsets = value; }
		}
	}
}
