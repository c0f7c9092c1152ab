/*
 * Holds the content description of a home base as a world object. It keeps point lists for where
 * engagement happens and what is blocked, the names of item content and of narrative and audio
 * sets, optional map and in-use sprites, and a safe-area rectangle. Every member is a plain stored
 * value with no logic, filled in by the content or XML serializer or by code.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content
{
	/// <summary>
	/// Base Class for all Interface content.
	/// This is a serializable class.
	/// </summary>
	public class HomeBase : WorldObject
	{
		/// <summary>
		/// engageArea and blocked start null until content or code assigns them, while
		/// itemContentNames starts as an empty list, so the two point lists need a null check
		/// before iterating.
		/// </summary>
		protected List<AssetQualifiedPoint> engageArea;
		private string itemContentName;
		private List<string> itemContentNames = new List<string>();
		private string narrativeSet;
		private string audioSet;
		private AnimatingSpriteContent mapSprite = null;
		private AnimatingSpriteContent usingSprite = null;
		protected List<AssetQualifiedPoint> blocked;
		private Rectangle safeArea;

		/// <summary>
		/// The XmlArray attributes make XML serialization write this list as an EngageArea element
		/// holding one Item element per point; Blocked follows the same pattern.
		/// </summary>
		[ContentSerializer(Optional = true)]
        [XmlArray("EngageArea")]
        [XmlArrayItem("Item", typeof(AssetQualifiedPoint))]
		public List<AssetQualifiedPoint> EngageArea
		{
			get { return engageArea; }
			set { engageArea = value; }
		}

		public string ItemContentName
		{
			get { return itemContentName; }
			set { itemContentName = value; }
		}

		public string NarrativeSet
		{
			get { return narrativeSet; }
			set { narrativeSet = value; }
		}

		public string AudioSet
		{
			get { return audioSet; }
			set { audioSet = value; }
		}

		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent MapSprite
		{
			get { return mapSprite; }
			set { mapSprite = value; }
		}

		[ContentSerializer(Optional = true)]
		public AnimatingSpriteContent UsingSprite
		{
			get { return usingSprite; }
			set { usingSprite = value; }
		}

		[ContentSerializer(Optional = true)]
		public List<string> ItemContentNames
		{
			get { return itemContentNames; }
			set { itemContentNames = value; }
		}

		[ContentSerializer(Optional = true)]
		[XmlArray("Blocked")]
        [XmlArrayItem("Item", typeof(AssetQualifiedPoint))]
		public List<AssetQualifiedPoint> Blocked
		{
			get { return blocked; }
			set { blocked = value; }
		}

		[ContentSerializer(Optional = true)]
		public Rectangle SafeArea
		{
			get { return safeArea; }
			set { safeArea = value; }
		}
	}
}
