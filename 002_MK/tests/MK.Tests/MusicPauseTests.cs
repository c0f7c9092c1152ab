/*
 * Checks a challenge's music and the pause screen's full-screen and main menu entries, playing as
 * a profile named "Pat" saved in a temporary folder of the test's own. The constructor starts play
 * through the fixture, turns assists off and selects challenge 0 of stage 0, and Dispose hands the
 * folder to fixture.EndPlay. The music test loads and starts the challenge through SessionManager
 * and reads MediaPlayer. The pause test opens the pause screen from a gameplay screen with Escape
 * and drives it with keys.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;
using Xunit;
using MK.Managers;
using MK.Views;
using CALNELIA.Managers;
using CALNELIA.Storage;
using CALNELIA.Views;

namespace MK.Tests
{
    /// <summary>
    /// The music of a challenge, and the pause screen's full screen and its way to the main menu.
    /// </summary>
    [Collection("Play")]
    public class MusicPauseTests : IDisposable
    {
        private readonly GameFixture fixture;
        /// <summary>
        /// A new Guid per test instance keeps each test's saves apart from those of other tests and
        /// earlier runs.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "mk-pause-" + Guid.NewGuid().ToString("N"));

        public MusicPauseTests(GameFixture fixture)
        {
            this.fixture = fixture;
            fixture.PlayAs("Pat", folder);
            GameOptionsManager.Options.SetAssistsOn(false);
            SessionManager.CurrentSession.SelectChallenge(0, 0);
        }

        public void Dispose()
        {
            fixture.EndPlay(folder);
        }

        private ScreenManager Screens
        {
            get { return fixture.Game.ScreenManager; }
        }

        /// <summary>
        /// Each key follows an input with no key, so repeated keys are seen as separate presses;
        /// the keys are pressed in the order given.
        /// </summary>
        private void Press(GameScreen screen, params Keys[] keys)
        {
            foreach (Keys key in keys)
            {
                screen.HandleInput(fixture.Press());
                screen.HandleInput(fixture.Press(key));
            }
        }

        [Fact]
        public void AChallengePlaysTheChosenThemeOrItsOwnMusicLoopingAtTheMusicVolumeUntilTheGameEnds()
        {
            // With an empty theme name the challenge plays its own music, named with BackyardTheme
            // here.
            GameOptionsManager.Options.SetMusicThemeName("");
            SessionManager.LoadChallenge();
            SessionManager.StartChallenge();
            Assert.Contains("BackyardTheme", MediaPlayer.Queue.ActiveSong.Name);
            // Ending the game stops the player.
            SessionManager.EndGame();
            Assert.Equal(MediaState.Stopped, MediaPlayer.State);

            GameOptionsManager.Options.SetMusicThemeName("Quiet");
            // Moving the volume one step before the challenge starts lets the check below compare
            // MediaPlayer.Volume with the changed MusicLevel.
            GameOptionsManager.ChangeMusicVolume(-0.05f);
            SessionManager.LoadChallenge();
            SessionManager.StartChallenge();
            Assert.Contains("QuietTheme", MediaPlayer.Queue.ActiveSong.Name);
            Assert.Equal(MediaState.Playing, MediaPlayer.State);
            Assert.True(MediaPlayer.IsRepeating);
            Assert.Equal(GameOptionsManager.Options.MusicLevel, MediaPlayer.Volume);
        }

        [Fact]
        public void ThePauseScreenSwitchesFullScreenKeepingTheOptionAndItsMainMenuSavesOnTheWay()
        {
            bool isFullScreen = GameOptionsManager.Options.IsFullScreen;
            GameplayScreen gameplay = new GameplayScreen();
            Screens.AddScreen(gameplay);
            fixture.Frame();
            Press(gameplay, Keys.Escape);
            GameScreen pause = Screens["PauseScreen"];

            // The fourth entry switches full screen. Both the option and the GraphicsDeviceManager
            // follow, and reloading the options shows the change was saved.
            Press(pause, Keys.Down, Keys.Down, Keys.Down, Keys.Enter);
            Assert.Equal(!isFullScreen, GameOptionsManager.Options.IsFullScreen);
            Assert.Equal(!isFullScreen, ((GraphicsDeviceManager)fixture.Game.Services.GetService(typeof(IGraphicsDeviceManager))).IsFullScreen);
            GameOptionsManager.LoadOptions();
            Assert.Equal(!isFullScreen, GameOptionsManager.Options.IsFullScreen);
            // The cursor is still on the full-screen entry, so Enter switches back.
            Press(pause, Keys.Enter);
            Assert.Equal(isFullScreen, GameOptionsManager.Options.IsFullScreen);

            // One step below the full-screen entry leads to the main menu through a SavingScreen.
            // After five frames the main menu is the only screen, and Pat's profile is among the
            // saved ones.
            Press(pause, Keys.Down, Keys.Enter);
            Assert.IsType<SavingScreen>(Screens.GetScreens().Last());
            for (int frame = 0; frame < 5; frame++)
                fixture.Frame();
            Assert.IsType<MainMenuScreen>(Assert.Single(Screens.GetScreens()));
            Assert.Contains(StorageManager.GetSavedProfiles(), profile => profile.ProfileName == "Pat");
        }
    }
}
