/*
 * Declares constructors, Resume and static XML Save and Load methods for an animating sprite's
 * state. Every body is empty, so the content passed in is not kept and nothing is written or read.
 */
using System.Xml;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;
using CALNELIA.Common;
using RALLARIO.Common.Define.Content;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Storage
{
	public class AnimatingSpriteState
	{
		#region Properties
		#endregion

		#region Constructors
		public AnimatingSpriteState()
		{
		}
		public AnimatingSpriteState(AnimatingSpriteContent content)
		{
		}
		#endregion

		#region Resume
		public void Resume()
		{
		}
		#endregion

		#region Read/Write

		public static void Save(XmlWriter xmlWriter)
		{
		}
		public static void Load(XmlReader xmlReader)
		{
		}
		#endregion
	}
}
