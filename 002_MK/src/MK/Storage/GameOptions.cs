/*
 * Holds the player's options: assists, music and effect volumes with their on switches, the music
 * theme name and full screen. Values change only through the Set methods and are read through
 * properties.
 */
using System.Xml.Serialization;
using MK.Managers;

namespace MK.Storage
{
    public class GameOptions
    {
        private bool _assistsOn;
        private float _musicLevel;
        private bool _musicOn;
        private float _soundEffectsLevel;
        private bool _soundOn;
        private string _musicThemeName;
        private bool _isFullScreen;

        public bool AssistsOn
        {
            get { return _assistsOn; }
            
        }

        public void SetAssistsOn(bool assistsOn)
        {
            _assistsOn = assistsOn;
            // Also passes the choice to AssistManager.SetAssists, so GameOptionsManager's defaults
            // and Load reach it too; Apply does not touch assists.
            AssistManager.SetAssists(assistsOn);
        }

        public float MusicLevel
        {
            get { return _musicLevel; }
           
        }

        public void SetMusicLevel(float musicLevel)
        {
            // Stored as given; the 0 to 1 range is kept by GameOptionsManager's volume changes,
            // not here.
            _musicLevel = musicLevel;
        }

        public bool MusicOn
        {
            get { return _musicOn; }
        }

        public void SetMusicOn(bool musicOn)
        {
            _musicOn = musicOn;
        }

        public float SoundEffectsLevel
        {
            get { return _soundEffectsLevel; }
        }

        public void SetSoundEffectsLevel(float soundEffectsLevel)
        {
            _soundEffectsLevel = soundEffectsLevel;
        }

        public bool SoundEffectsOn
        {
            get { return _soundOn; }
        }

        public void SetSoundEffectsOn(bool soundOn)
        {
            _soundOn = soundOn;
        }


        public string GetMusicThemeName()
        {
            return _musicThemeName;
        }

        public void SetMusicThemeName(string name)
        {
            // May be null; GameOptionsManager saves null as an empty string.
            _musicThemeName = name;
        }

        public bool IsFullScreen
        {
            get { return _isFullScreen; }
        }

        public void SetFullScreen(bool isFullScreen)
        {
            _isFullScreen = isFullScreen;
        }


    }
}
