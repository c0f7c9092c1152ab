/*
 * Holds one spawn location from content data: a point and facing direction, optional priority and
 * usage-limit ranges, and asset qualifiers. The owning map and the use count are excluded from
 * content serialization, so they keep their defaults until set through their setters.
 */
namespace RALLARIO.Common.Define.Content
{
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework;
	using Microsoft.Xna.Framework.Content;

	public class SpawnPoint
	{
		private Map map;

		private Point position;

		private Direction faceDirection;

		private Int32Range priority;

		private Int32Range maxTimesUsed;

		private int timesUsed;

		/// <summary>
		/// This list has no initializer, so it stays null unless content supplies it or the setter
		/// assigns one; check for null before iterating.
		/// </summary>
		protected List<AssetQualifier> assetQualifiers;

		[ContentSerializerIgnore]
		public Map Map
		{
			get { return map; }
			set { map = value; }
		}

		public Point Position
		{
			get { return position; }
			set { position = value; }
		}

		public Direction FaceDirection
		{
			get { return faceDirection; }
			set { faceDirection = value; }
		}

		[ContentSerializer(Optional = true)]
		public Int32Range Priority
		{
			get { return priority; }
			set { priority = value; }
		}

		[ContentSerializer(Optional = true)]
		public Int32Range MaxTimesUsed
		{
			get { return maxTimesUsed; }
			set { maxTimesUsed = value; }
		}

		[ContentSerializerIgnore]
		public int TimesUsed
		{
			get { return timesUsed; }
			set { timesUsed = value; }
		}

		[XmlArray("AssetQualifiers")]
		[XmlArrayItem("Item", typeof(AssetQualifier))]
		[ContentSerializer(Optional = true)]
		public List<AssetQualifier> AssetQualifiers
		{
			get { return assetQualifiers; }
			set { assetQualifiers = value; }
		}

	}
}
