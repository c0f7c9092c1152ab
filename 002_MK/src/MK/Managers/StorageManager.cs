/*
 * Keeps the game state and up to MaximumSavedProfiles player profiles as files in one save folder.
 * SaveFolder resolves that folder, from an environment variable or the user's application data,
 * and creates it on each use. The game state, an XML file, holds the next profile file number;
 * SaveProfile draws a name from it, saves the state, then writes the profile as binary. XML
 * errors, and short or malformed profiles, come back wrapped in SaveLoadException.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using MK.Storage;

namespace MK.Managers
{
    public class StorageManager
    {
        public const int MaximumSavedProfiles = 5;

        protected static GameState _gameStateData;
        private static ProfileState _currentProfile;
        /// <summary>
        /// When set, SaveProfile writes nothing and returns false.
        /// </summary>
        private static bool isNoSaveSelected;

        public static string SavedGameContainerName;
        public static string SavedGameStateFileName;

        public static GameState GameStateData
        {
            get { return _gameStateData; }
        }

        private StorageManager()
        {
        }

        public static ProfileState CurrentProfile
        {
            get { return _currentProfile; }
        }

        public static void SetCurrentProfile(ProfileState profile)
        {
            _currentProfile = profile;
        }

        public static bool IsNoSaveSelected
        {
            get { return isNoSaveSelected; }
            set { isNoSaveSelected = value; }
        }

        /// <summary>
        /// The environment variable that names the save folder; without it, saves go to a
        /// folder of SavedGameContainerName in the user's application data.
        /// </summary>
        public const string SaveFolderVariable = "MK_SAVE_FOLDER";
        private const string _ProfileFilePrefix = "Profile";
        private const string _ProfileFileExtension = ".sav";

        static StorageManager()
        {
            // Public static fields, so a different folder or file name can be set before the first
            // save or load.
            SavedGameContainerName = "MK";
            SavedGameStateFileName = "GameState.xml";
        }

        /// <summary>
        /// The folder the game state and the profiles are written in.
        /// </summary>
        public static string SaveFolder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable(SaveFolderVariable);
                if (String.IsNullOrEmpty(folder))
                {
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), SavedGameContainerName);
                }
                // Created on every read; CreateDirectory does nothing when the folder exists.
                Directory.CreateDirectory(folder);
                return folder;
            }
        }

        /// <summary>
        /// Reads the game state from the save folder; a new one when none was saved.
        /// </summary>
        public static GameState LoadGameState()
        {
            // A fresh state replaces the old one before reading, so a file that fails midway
            // leaves a partly filled state in GameStateData.
            _gameStateData = new GameState();
            string path = Path.Combine(SaveFolder, SavedGameStateFileName);
            if (File.Exists(path))
            {
                try
                {
                    XmlReaderSettings settings = new XmlReaderSettings();
                    settings.IgnoreWhitespace = true;
                    using (XmlReader reader = XmlReader.Create(path, settings))
                    {
                        _gameStateData.Load(reader);
                    }
                }
                catch (XmlException e)
                {
                    // Only XML errors are wrapped; others, such as a locked file, pass up as they
                    // are.
                    throw new SaveLoadException("The game state could not be read: " + path, e);
                }
            }
            return _gameStateData;
        }

        public static void SaveGameState()
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            using (XmlWriter writer = XmlWriter.Create(Path.Combine(SaveFolder, SavedGameStateFileName), settings))
            {
                // Needs GameStateData set first, by LoadGameState.
                _gameStateData.Save(writer);
            }
        }

        /// <summary>
        /// The profiles saved in the save folder, oldest file first.
        /// </summary>
        public static List<ProfileState> GetSavedProfiles()
        {
            List<ProfileState> profiles = new List<ProfileState>();
            List<string> files = new List<string>(Directory.GetFiles(SaveFolder, _ProfileFilePrefix + "*" + _ProfileFileExtension));
            // File numbers are padded to four digits, so ordinal order is number order, e.g.
            // Profile0002.sav before Profile0010.sav.
            files.Sort(StringComparer.Ordinal);
            foreach (string file in files)
            {
                // Each file is read through LoadProfile, so one broken profile throws and no list
                // is returned.
                profiles.Add(LoadProfile(Path.GetFileName(file)));
            }
            return profiles;
        }

        /// <summary>
        /// Reads one profile file.
        /// </summary>
        public static ProfileState LoadProfile(string fileName)
        {
            ProfileState profile = new ProfileState();
            try
            {
                using (BinaryReader reader = new BinaryReader(File.OpenRead(Path.Combine(SaveFolder, fileName))))
                {
                    profile.Load(reader);
                }
            }
            catch (EndOfStreamException e)
            {
                // A file too short for Load, or one that gives a FormatException, is reported as
                // broken; a missing file passes up as FileNotFoundException.
                throw new SaveLoadException("The profile is broken: " + fileName, e);
            }
            catch (FormatException e)
            {
                throw new SaveLoadException("The profile is broken: " + fileName, e);
            }
            // The file name is kept on the profile so a later SaveProfile overwrites this file
            // instead of taking a new number.
            profile.SessionFileName = fileName;
            return profile;
        }

        /// <summary>
        /// Writes the profile to its file; a new profile gets the next file number. With
        /// MaximumSavedProfiles saved already, a new profile is refused.
        /// </summary>
        /// <returns>false when the profile was refused</returns>
        public static bool SaveProfile(ProfileState profile, Action<StorageManagerEventArgs<object>> onComplete)
        {
            if (isNoSaveSelected)
            {
                return false;
            }
            // Only a profile without a file counts toward the limit; an existing one is always
            // overwritten.
            if (profile.SessionFileName == null)
            {
                if (GetSavedProfiles().Count >= MaximumSavedProfiles)
                {
                    return false;
                }
                // The next file number lives in the game state, so it is loaded if nothing has
                // read it yet.
                if (_gameStateData == null)
                {
                    LoadGameState();
                }
                // E.g. NextFileNum 7 gives Profile0007.sav, and the number then becomes 8.
                profile.SessionFileName = _ProfileFilePrefix + _gameStateData.NextFileNum.ToString("D4") + _ProfileFileExtension;
                _gameStateData.NextFileNum++;
                // The raised number is saved before the profile is written, so a number is not
                // handed out twice even if the profile write fails.
                SaveGameState();
            }
            profile.FileSavedDate = DateTime.Now;
            using (BinaryWriter writer = new BinaryWriter(File.Create(Path.Combine(SaveFolder, profile.SessionFileName))))
            {
                profile.Save(writer);
            }
            if (onComplete != null)
            {
                // Called synchronously, after the file is closed, with the profile passed to the
                // event args.
                onComplete(new StorageManagerEventArgs<object>(profile));
            }
            return true;
        }

        public static void DeleteProfile(ProfileState profile)
        {
            File.Delete(Path.Combine(SaveFolder, profile.SessionFileName));
            // Compared by reference; the current profile is cleared only when it is this very
            // object.
            if (_currentProfile == profile)
            {
                _currentProfile = null;
            }
        }
    }
}
