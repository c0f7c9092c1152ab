/*
 * Starts the real game once for a shared xUnit collection and checks three things: that the game
 * reaches the main menu, that the main menu can exit and open the profiles screen, and that a menu
 * screen answers the cursor, OK and back keys. GameFixture owns the single game instance and a
 * private clock. Its Press, Click and Frame build one 16 ms frame of input at a time and feed it
 * to the static InputManager, so tests drive screens directly rather than through the game loop.
 * PlayAs and EndPlay bracket a session with a profile and a save folder and are meant to be used
 * as a pair, since both change process-wide state: an environment variable, the current profile
 * and the screen stack.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Xunit;
using MK.Managers;
using MK.Views;
using MK.Storage;
using CALNELIA.Views;
using CALNELIA.Storage;
using CALNELIA.Managers;

namespace MK.Tests
{
    /// <summary>
    /// The game started through its own start, under Xvfb, run frame by frame.
    /// </summary>
    public sealed class GameFixture : IDisposable
    {
        public global::MK.MK Game { get; private set; }
        public bool HasExited { get; private set; }

        public GameFixture()
        {
            // Set before the game is constructed so its audio setup reads it; the null driver lets
            // the game start without a sound device.
            Environment.SetEnvironmentVariable("ALSOFT_DRIVERS", "null");
            Game = new global::MK.MK();
            // Exiting fires when the game asks to end; the flag lets ExitOnTheMainMenuEndsTheGame
            // see it after RunOneFrame.
            Game.Exiting += (sender, args) => HasExited = true;
            // The bootstrap screens need real frames to hand over to the main menu. At most ten
            // are run, and if the menu is still absent the loop just stops and
            // TheStartLeadsThroughBootstrapToTheMainMenu fails.
            for (int frame = 0; frame < 10 && Game.ScreenManager["MainMenuScreen"] == null; frame++)
                Game.RunOneFrame();
        }

        /// <summary>
        /// The fixture's own clock for input frames. It starts at 10 s and each Input call adds 16
        /// ms, so the first frame reports 10.016 s and the next 10.032 s, and total time keeps
        /// rising across all tests sharing the fixture.
        /// </summary>
        private TimeSpan time = TimeSpan.FromSeconds(10);

        /// <summary>
        /// Hands the input manager one frame with these keys down, as the screen manager does.
        /// </summary>
        public GameTime Press(params Keys[] keys)
        {
            // With no keys this is a frame with everything up; tests send one before each key so
            // that the key's frame follows one where it was up.
            return Input(new KeyboardState(keys), new MouseState());
        }

        /// <summary>
        /// A left click at that point: one frame with the button down there, one with it up.
        /// </summary>
        public GameTime Click(GameScreen screen, Point at)
        {
            GameTime gameTime = null;
            // Two frames at the same point: left down, then left up, with every other button up
            // and the wheel at zero. Both go to the screen so it sees the whole click.
            foreach (ButtonState left in new[] { ButtonState.Pressed, ButtonState.Released })
            {
                gameTime = Input(new KeyboardState(), new MouseState(at.X, at.Y, 0, left, ButtonState.Released, ButtonState.Released, ButtonState.Released, ButtonState.Released));
                screen.HandleInput(gameTime);
            }
            // The time of the release frame.
            return gameTime;
        }

        private GameTime Input(KeyboardState keyboard, MouseState mouse)
        {
            time += TimeSpan.FromMilliseconds(16);
            GameTime gameTime = new GameTime(time, TimeSpan.FromMilliseconds(16));
            // Passes the identity matrix and four default pad states, one per player index, with
            // the given keyboard and mouse.
            InputManager.Update(gameTime, Matrix.Identity, keyboard, mouse, new GamePadState[4]);
            return gameTime;
        }

        /// <summary>
        /// One frame of the game: the screen manager updates and draws its screens.
        /// </summary>
        public GameTime Frame()
        {
            // Takes its time from an empty Press, so Update and Draw run on the same clock as the
            // tests' input frames rather than on the game's own timing.
            GameTime gameTime = Press();
            Game.ScreenManager.Update(gameTime);
            Game.ScreenManager.Draw(gameTime);
            return gameTime;
        }

        /// <summary>
        /// A new session played by a new profile of that name, saving to the folder.
        /// </summary>
        public ProfileState PlayAs(string name, string folder)
        {
            // The save folder variable is set before LoadGameState so that storage works in the
            // test's folder.
            Environment.SetEnvironmentVariable(StorageManager.SaveFolderVariable, folder);
            StorageManager.IsNoSaveSelected = false;
            StorageManager.LoadGameState();
            SessionManager.StartNewSession(Game.ScreenManager);
            ProfileState profile = new ProfileState();
            profile.SetProfileName(name);
            profile.Player.PlayerName = name;
            StorageManager.SetCurrentProfile(profile);
            SessionManager.SetProfile(profile);
            profile.Resume();
            // ChosenCards is static, so it is cleared to drop kardz left over from an earlier test
            // in the same process.
            TowerManager.ChosenCards.Clear();
            return profile;
        }

        /// <summary>
        /// Ends what PlayAs began: the game, the screens (the main menu alone again), the profile
        /// and the save folder.
        /// </summary>
        public void EndPlay(string folder)
        {
            // Undoes PlayAs step by step; the save folder is deleted with everything in it, and a
            // folder that was never created is skipped.
            SessionManager.EndGame();
            ShowAlone(new MainMenuScreen());
            StorageManager.SetCurrentProfile(null);
            Environment.SetEnvironmentVariable(StorageManager.SaveFolderVariable, null);
            if (Directory.Exists(folder))
                Directory.Delete(folder, true);
        }

        /// <summary>
        /// Removes every screen and shows this one alone.
        /// </summary>
        public void ShowAlone(GameScreen screen)
        {
            // Each listed screen is removed before the new one is added, so afterwards GetScreens
            // holds this screen alone.
            foreach (GameScreen shown in Game.ScreenManager.GetScreens())
                Game.ScreenManager.RemoveScreen(shown);
            Game.ScreenManager.AddScreen(screen);
        }

        public void Dispose()
        {
            // xUnit disposes a collection fixture once, after the last test of the collection, so
            // one game serves all of them.
            Game.Dispose();
        }
    }

    /// <summary>
    /// Ties GameFixture to the "Game" collection: xUnit creates one fixture for every class marked
    /// with this collection and runs their tests one after another, never in parallel.
    /// </summary>
    [CollectionDefinition("Game")]
    public class GameCollection : ICollectionFixture<GameFixture> { }

    [Collection("Game")]
    public class GameStartTests
    {
        private readonly GameFixture fixture;

        /// <summary>
        /// xUnit injects the shared fixture, whose constructor has already brought the game to the
        /// main menu.
        /// </summary>
        public GameStartTests(GameFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void TheStartLeadsThroughBootstrapToTheMainMenu()
        {
            GameScreen[] screens = fixture.Game.ScreenManager.GetScreens();
            // Exactly one screen, the main menu, so the bootstrap screens are gone; the header
            // font shows content loading ran.
            Assert.IsType<MainMenuScreen>(Assert.Single(screens));
            Assert.NotNull(FontManager.GetFont(FontManager.HeaderFontIndex));
        }

        [Fact]
        public void ExitOnTheMainMenuEndsTheGame()
        {
            GameScreen mainMenu = fixture.Game.ScreenManager["MainMenuScreen"];
            // Up from the menu's starting entry, with an up frame before each key, is expected to
            // reach the exit entry; RunOneFrame then lets the game act on it.
            mainMenu.HandleInput(fixture.Press());
            mainMenu.HandleInput(fixture.Press(Keys.Up));
            mainMenu.HandleInput(fixture.Press());
            mainMenu.HandleInput(fixture.Press(Keys.Enter));
            fixture.Game.RunOneFrame();
            Assert.True(fixture.HasExited);
        }

        [Fact]
        public void BackOnProfilesReturnsToTheMainMenu()
        {
            ScreenManager screens = fixture.Game.ScreenManager;
            MainMenuScreen mainMenu = new MainMenuScreen();
            fixture.ShowAlone(mainMenu);
            // A fresh menu shown alone keeps the test independent of what earlier tests left; Down
            // and Enter on it open the profiles screen on top.
            mainMenu.HandleInput(fixture.Press());
            mainMenu.HandleInput(fixture.Press(Keys.Down));
            mainMenu.HandleInput(fixture.Press(Keys.Enter));
            ProfilesScreen profiles = Assert.IsType<ProfilesScreen>(screens.GetScreens().Last());

            profiles.HandleInput(fixture.Press(Keys.Escape));
            // Escape starts the profiles screen's exit. One hundred updates, 1.6 s of fixture
            // time, give its transition time to finish and remove it.
            for (int frame = 0; frame < 100; frame++)
                screens.Update(fixture.Press());
            Assert.Same(mainMenu, Assert.Single(screens.GetScreens()));
            Assert.True(mainMenu.IsActive);
            // Restores a fresh main menu for the tests that follow.
            fixture.ShowAlone(new MainMenuScreen());
        }

        /// <summary>
        /// A menu of three entries whose Selected handlers record the chosen entry's text, so the
        /// test can see which entry OK fired.
        /// </summary>
        private class ThreeEntryMenu : MenuScreen
        {
            public string Chosen;
            public ThreeEntryMenu()
            {
                foreach (string text in new[] { "One", "Two", "Three" })
                {
                    MenuEntry entry = new MenuEntry(text);
                    entry.Selected += (sender, args) => Chosen = ((MenuEntry)sender).Text;
                    MenuEntries.Add(entry);
                }
            }
        }

        [Fact]
        public void MenuEntriesAnswerTheCursorOkAndBackActions()
        {
            ThreeEntryMenu menu = new ThreeEntryMenu();
            fixture.Game.ScreenManager.AddScreen(menu);

            // The assertion expects the cursor to wrap: from One, Down gives Two, then Three, then
            // wraps to One, and Up wraps back to Three.
            foreach (Keys key in new[] { Keys.Down, Keys.Down, Keys.Down, Keys.Up })
            {
                menu.HandleInput(fixture.Press());
                menu.HandleInput(fixture.Press(key));
            }
            menu.HandleInput(fixture.Press(Keys.Enter));
            Assert.Equal("Three", menu.Chosen);

            // Enter sent again without an up frame is held, not new. After Chosen is reset, the
            // held Enter leaves it null, so a held key fires Selected only once.
            menu.HandleInput(fixture.Press(Keys.Enter));
            Assert.Equal("Three", menu.Chosen);
            menu.Chosen = null;
            menu.HandleInput(fixture.Press(Keys.Enter));
            Assert.Null(menu.Chosen);

            menu.HandleInput(fixture.Press());
            // Escape, after an up frame, removes the menu from the screen manager.
            menu.HandleInput(fixture.Press(Keys.Escape));
            Assert.DoesNotContain(menu, fixture.Game.ScreenManager.GetScreens());
        }
    }
}
