using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Media;
namespace MK.Managers
{
	public class AudioManager : GameComponent
	{
		public AudioManager(Game game)
			: base(game)
		{
		}
		/// <summary>
		/// Audio settings hooks; load and save read and write nothing, so the stream is left
		/// untouched.
		/// </summary>
		public static void Load(BinaryReader reader)
		{
		}
		public static void Save(BinaryWriter writer)
		{
		}
		public static void Load(XmlReader xmlReader)
		{
		}
		public static void Save(XmlWriter writer)
		{
		}
	}
}
