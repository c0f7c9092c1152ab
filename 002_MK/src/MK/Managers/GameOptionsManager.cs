using System;
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Media;
using MK.Storage;

namespace MK.Managers
{
    /// <summary>
    /// Holds the player's options, applies them to the music and the sound effects, and keeps
    /// them in a file in the save folder.
    /// </summary>
    public class GameOptionsManager
    {
        public const string OptionsFileName = "Options.xml";

        private static GameOptions _options;

        /// <summary>
        /// The options in force; until some are loaded, full volumes with music, sounds and
        /// assists on.
        /// </summary>
        public static GameOptions Options
        {
            get
            {
                if (_options == null)
                {
                    _options = new GameOptions();
                    _options.SetMusicLevel(1f);
                    _options.SetMusicOn(true);
                    _options.SetSoundEffectsLevel(1f);
                    _options.SetSoundEffectsOn(true);
                    _options.SetAssistsOn(true);
                }
                return _options;
            }
        }

        /// <summary>
        /// Moves the music volume by delta, kept within 0 to 1.
        /// </summary>
        public static void ChangeMusicVolume(float delta)
        {
            Options.SetMusicLevel(step(Options.MusicLevel, delta));
            Apply();
        }

        /// <summary>
        /// Moves the sound effects volume by delta, kept within 0 to 1.
        /// </summary>
        public static void ChangeEffectsVolume(float delta)
        {
            Options.SetSoundEffectsLevel(step(Options.SoundEffectsLevel, delta));
            Apply();
        }

        private static float step(float level, float delta)
        {
            return (float)Math.Round(MathHelper.Clamp(level + delta, 0f, 1f), 2);
        }

        /// <summary>
        /// Sets the music and sound effect volumes from the options.
        /// </summary>
        public static void Apply()
        {
            MediaPlayer.Volume = Options.MusicOn ? Options.MusicLevel : 0f;
            SoundEffect.MasterVolume = Options.SoundEffectsOn ? Options.SoundEffectsLevel : 0f;
        }

        /// <summary>
        /// Reads the options kept in the save folder, when there are some, and applies them.
        /// </summary>
        public static void LoadOptions()
        {
            string path = Path.Combine(StorageManager.SaveFolder, OptionsFileName);
            if (File.Exists(path))
            {
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.IgnoreWhitespace = true;
                using (XmlReader reader = XmlReader.Create(path, settings))
                {
                    new GameOptionsManager().Load(reader);
                }
            }
            Apply();
        }

        public static void SaveOptions()
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            using (XmlWriter writer = XmlWriter.Create(Path.Combine(StorageManager.SaveFolder, OptionsFileName), settings))
            {
                new GameOptionsManager().Save(writer);
            }
        }

        public void Load(XmlReader xmlReader)
        {
            GameOptions options = new GameOptions();
            xmlReader.ReadStartElement("GameOptions");
            options.SetAssistsOn(xmlReader.ReadElementContentAsBoolean("AssistsOn", ""));
            options.SetMusicLevel(xmlReader.ReadElementContentAsFloat("MusicLevel", ""));
            options.SetMusicOn(xmlReader.ReadElementContentAsBoolean("MusicOn", ""));
            options.SetSoundEffectsLevel(xmlReader.ReadElementContentAsFloat("SoundEffectsLevel", ""));
            options.SetSoundEffectsOn(xmlReader.ReadElementContentAsBoolean("SoundEffectsOn", ""));
            options.SetMusicThemeName(xmlReader.ReadElementContentAsString("MusicThemeName", ""));
            options.SetFullScreen(xmlReader.ReadElementContentAsBoolean("FullScreen", ""));
            xmlReader.ReadEndElement();
            _options = options;
        }

        public void Save(XmlWriter writer)
        {
            writer.WriteStartElement("GameOptions");
            writer.WriteElementString("AssistsOn", XmlConvert.ToString(Options.AssistsOn));
            writer.WriteElementString("MusicLevel", XmlConvert.ToString(Options.MusicLevel));
            writer.WriteElementString("MusicOn", XmlConvert.ToString(Options.MusicOn));
            writer.WriteElementString("SoundEffectsLevel", XmlConvert.ToString(Options.SoundEffectsLevel));
            writer.WriteElementString("SoundEffectsOn", XmlConvert.ToString(Options.SoundEffectsOn));
            writer.WriteElementString("MusicThemeName", Options.GetMusicThemeName() ?? "");
            writer.WriteElementString("FullScreen", XmlConvert.ToString(Options.IsFullScreen));
            writer.WriteEndElement();
        }
    }
}
