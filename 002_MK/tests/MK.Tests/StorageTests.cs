/*
 * Saves and loads profiles, the game state and the options in a save folder of the test's own,
 * named by a new Guid and given to StorageManager through its environment variable. The
 * constructor sets the variable, clears IsNoSaveSelected and loads the game state before any test
 * saves. Dispose clears the variable and deletes the folder with its contents. The tests check the
 * profile limit, that nothing is written with saving off, the refusal of an unknown data version
 * and of a cut file, an XML round trip of a challenge state, and the range of the volume options.
 */
using System;
using System.IO;
using System.Xml;
using MK.Exceptions;
using MK.Managers;
using MK.Storage;
using CALNELIA.Storage;
using Xunit;

namespace MK.Tests
{
    /// <summary>
    /// Profiles, the game state and the options, kept in a save folder of the test's own.
    /// </summary>
    [Collection("Game")]
    public class StorageTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "mk-saves-" + Guid.NewGuid().ToString("N"));

        public StorageTests()
        {
            Environment.SetEnvironmentVariable(StorageManager.SaveFolderVariable, folder);
            StorageManager.IsNoSaveSelected = false;
            StorageManager.LoadGameState();
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable(StorageManager.SaveFolderVariable, null);
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Gives both the profile and its player the name passed in.
        /// </summary>
        private static ProfileState newProfile(string name)
        {
            ProfileState profile = new ProfileState();
            profile.SetProfileName(name);
            profile.Player.PlayerName = name;
            return profile;
        }

        [Fact]
        public void ProfilesAreKeptAcrossAStartDeletedOnesGoAndTheSixthIsRefused()
        {
            ProfileState ann = newProfile("Ann");
            ann.Player.GameCoin = 42;
            ann.Player.InventoryContentNames = new System.Collections.Generic.List<string> { "WaterPistol", "Tank" };
            Assert.True(StorageManager.SaveProfile(ann, null));
            Assert.True(StorageManager.SaveProfile(newProfile("Bob"), null));

            // Loading the game state again reads the two profiles back from the folder, in the
            // order they were saved.
            StorageManager.LoadGameState();
            var profiles = StorageManager.GetSavedProfiles();
            Assert.Equal(new[] { "Ann", "Bob" }, profiles.ConvertAll(p => p.ProfileName));
            Assert.Equal(42, profiles[0].Player.GameCoin);
            Assert.Equal(ann.FileSavedDate, profiles[0].FileSavedDate);
            Assert.Equal(new[] { "WaterPistol", "Tank" }, profiles[0].Player.InventoryContentNames);
            // After two saves NextFileNum is 2.
            Assert.Equal(2, StorageManager.GameStateData.NextFileNum);

            StorageManager.DeleteProfile(profiles[1]);
            Assert.Equal(new[] { "Ann" }, StorageManager.GetSavedProfiles().ConvertAll(p => p.ProfileName));

            // With Ann left, four more saves make five, the count checked against
            // MaximumSavedProfiles below. The sixth save returns false and adds nothing.
            for (int i = 0; i < 4; i++)
                Assert.True(StorageManager.SaveProfile(newProfile("P" + i), null));
            Assert.False(StorageManager.SaveProfile(newProfile("Sixth"), null));
            Assert.Equal(StorageManager.MaximumSavedProfiles, StorageManager.GetSavedProfiles().Count);
        }

        [Fact]
        public void PlayingWithoutSavingWritesNothing()
        {
            // With IsNoSaveSelected set, SaveProfile returns false. The flag is cleared again
            // before the folder's profiles are listed, and the list is empty.
            StorageManager.IsNoSaveSelected = true;
            Assert.False(StorageManager.SaveProfile(newProfile("Ghost"), null));
            StorageManager.IsNoSaveSelected = false;
            Assert.Empty(StorageManager.GetSavedProfiles());
        }

        [Fact]
        public void AnUnknownDataVersionAndABrokenFileAreRefused()
        {
            Assert.True(StorageManager.SaveProfile(newProfile("Ann"), null));
            string path = Path.Combine(folder, StorageManager.GetSavedProfiles()[0].SessionFileName);
            byte[] saved = File.ReadAllBytes(path);

            // BinaryWriter.Write(string) writes a length prefix and the text, so the file now
            // holds only that version string, and GetSavedProfiles throws
            // InvalidDataVersionException.
            using (BinaryWriter writer = new BinaryWriter(File.Create(path)))
                writer.Write("DataVersion0.9");
            Assert.Throws<InvalidDataVersionException>(() => StorageManager.GetSavedProfiles());

            // The range keeps the saved bytes without their last three. With the file cut short,
            // GetSavedProfiles throws SaveLoadException.
            File.WriteAllBytes(path, saved[..(saved.Length - 3)]);
            Assert.Throws<SaveLoadException>(() => StorageManager.GetSavedProfiles());
        }

        [Fact]
        public void AChallengeStateSavedAsXmlLoadsBack()
        {
            // A new ChallengeState is saved as XML into a string and loaded into another. EOF
            // after Load shows the load read to the end of the document.
            StringWriter text = new StringWriter();
            using (XmlWriter writer = XmlWriter.Create(text))
                new ChallengeState().Save(writer);
            using (XmlReader reader = XmlReader.Create(new StringReader(text.ToString())))
            {
                reader.MoveToContent();
                new ChallengeState().Load(reader);
                Assert.True(reader.EOF);
            }
        }

        [Fact]
        public void OptionsAreKeptWithinTheirRange()
        {
            // One step down for music and one up for effects. The step up leaves effects at 1.
            GameOptionsManager.ChangeMusicVolume(-0.05f);
            GameOptionsManager.ChangeEffectsVolume(+0.05f);
            GameOptionsManager.Options.SetMusicThemeName("Night");
            GameOptionsManager.SaveOptions();
            float music = GameOptionsManager.Options.MusicLevel;
            float effects = GameOptionsManager.Options.SoundEffectsLevel;
            Assert.Equal(1f, effects);

            // Thirty steps of 0.05 make 1.5 in all, yet the music level stops at 0.
            for (int i = 0; i < 30; i++)
                GameOptionsManager.ChangeMusicVolume(-0.05f);
            Assert.Equal(0f, GameOptionsManager.Options.MusicLevel);

            // The thirty steps were never saved, so LoadOptions brings back the saved music level,
            // effects level and theme.
            GameOptionsManager.LoadOptions();
            Assert.Equal(music, GameOptionsManager.Options.MusicLevel);
            Assert.Equal(effects, GameOptionsManager.Options.SoundEffectsLevel);
            Assert.Equal("Night", GameOptionsManager.Options.GetMusicThemeName());
        }
    }
}
