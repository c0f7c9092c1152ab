using System.Collections.Generic;
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Media;
namespace MK.Managers
{
	public class AudioManager : GameComponent
	{
		private static string _Audio_Prefix = "Content\\Audio\\";
		private static AudioManager instance;
		private Dictionary<string, SoundEffect> soundEffects = new Dictionary<string, SoundEffect>();

		public AudioManager(Game game)
			: base(game)
		{
			instance = this;
		}

		/// <summary>
		/// Plays the sound of the given cue name, loaded from the content once.
		/// </summary>
		public static void PlayCue(string cueName)
		{
			SoundEffect soundEffect;
			if (!instance.soundEffects.TryGetValue(cueName, out soundEffect))
			{
				soundEffect = instance.Game.Content.Load<SoundEffect>(_Audio_Prefix + cueName);
				instance.soundEffects.Add(cueName, soundEffect);
			}
			soundEffect.Play();
		}

		/// <summary>
		/// Plays the song of the given cue name as music, over and over, at the music volume.
		/// </summary>
		public static void PlayMusic(string cueName)
		{
			MediaPlayer.IsRepeating = true;
			MediaPlayer.Play(instance.Game.Content.Load<Song>(_Audio_Prefix + cueName));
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
