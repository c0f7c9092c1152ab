/*
 * Drives the memory, arcade and splash mini games through the game fixture, one 16 ms frame at a
 * time, and checks how each is won and lost. The constructor starts a fresh session and Dispose
 * ends it and leaves the main menu alone on screen, so each test of the class begins from the same
 * screens. Play selects a challenge on the mini games stage and builds the screen the mini games
 * screen would build for it. PlayToPrompt then runs frames until the session completes and the end
 * prompt waits for the user. Drop places kardz in the arcade game with the keys a player uses.
 */
using System;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Xunit;
using MK.Characters;
using MK.Managers;
using MK.Views;
using CALNELIA.Managers;
using CALNELIA.Views;

namespace MK.Tests
{
    /// <summary>
    /// The three mini games, chosen from the main menu and played through their own screens and
    /// the session, frame by frame, to their win and their loss.
    /// </summary>
    [Collection("Play")]
    public class MiniGamePlayTests : IDisposable
    {
        /// <summary>
        /// Stage passed to SelectChallenge; on it, challenge 0 is played here as the arcade game, 1
        /// as memory and 2 as splash.
        /// </summary>
        private const int MINI_GAMES_STAGE = 1;
        private readonly GameFixture fixture;

        public MiniGamePlayTests(GameFixture fixture)
        {
            this.fixture = fixture;
            // A session must exist before Play, which calls SelectChallenge on
            // SessionManager.CurrentSession.
            SessionManager.StartNewSession(Screens);
        }

        public void Dispose()
        {
            SessionManager.EndSession();
            // Leaving the main menu alone on screen lets the next test find "MainMenuScreen" in
            // the screen manager, as the main menu test expects.
            fixture.ShowAlone(new MainMenuScreen());
        }

        private ScreenManager Screens
        {
            get { return fixture.Game.ScreenManager; }
        }

        private void Press(GameScreen screen, Keys key)
        {
            // An input with no key is handled before each key, so every key follows a released
            // state, even when the same key is pressed twice in a row.
            screen.HandleInput(fixture.Press());
            screen.HandleInput(fixture.Press(key));
        }

        private T Play<T>(int challengeIndex) where T : MiniGameScreen
        {
            SessionManager.CurrentSession.SelectChallenge(MINI_GAMES_STAGE, challengeIndex);
            // The cast throws InvalidCastException if the challenge's data makes
            // CreateMiniGameScreen build another kind of screen, so a wrong index fails here.
            T game = (T)MiniGamesScreen.CreateMiniGameScreen(SessionManager.CurrentSession.CurrentChallenge.ChallengeData);
            // Once added to the screen manager, the game is run by each fixture.Frame call.
            Screens.AddScreen(game);
            return game;
        }

        /// <summary>
        /// Frames until the game's end prompt is up (its caption read), at most the time given.
        /// </summary>
        private void PlayToPrompt(MiniGameScreen game, int milliseconds, Action<GameTime> eachFrame)
        {
            // The first loop passes each frame's GameTime to eachFrame until the session is
            // Complete or the budget runs out. A budget of 120000 ms allows at most 7500 frames. A
            // budget of 0 runs no frame, for games already decided by direct calls.
            for (int time = 0; time < milliseconds && SessionManager.GameState != SessionManager.GameStateOption.Complete; time += 16)
                eachFrame(fixture.Frame());
            // Up to 15000 ms more of frames, without eachFrame, until the prompt is up; if it
            // never comes, the caller's asserts fail.
            for (int time = 0; time < 15000 && !IsPromptUp(game); time += 16)
                fixture.Frame();
        }

        /// <summary>
        /// GetField returns null if GameScreen has no such private field, and GetValue then throws
        /// NullReferenceException.
        /// </summary>
        private static bool IsPromptUp(MiniGameScreen game)
        {
            // The prompt takes the Ok action: it is up when Ok leaves the game.
            return (bool)typeof(GameScreen).GetField("_isWaitingForUser", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(game);
        }

        [Fact]
        public void MiniGamesFromTheMainMenuPlayMemoryToItsWinAndTheEndPromptLeadsBackToTheMiniGames()
        {
            // Three Downs and Enter choose the main menu's fourth entry, which the next lines
            // expect to open the mini games screen.
            GameScreen mainMenu = Screens["MainMenuScreen"];
            foreach (Keys key in new[] { Keys.Down, Keys.Down, Keys.Down, Keys.Enter })
                Press(mainMenu, key);
            // A frame runs before the lookup, which expects exactly one MiniGamesScreen among the
            // screens.
            fixture.Frame();
            MiniGamesScreen miniGames = Screens.GetScreens().OfType<MiniGamesScreen>().Single();
            // Right moves off the first mini game; the challenge name "M.1" checked below shows
            // the memory game was chosen.
            Press(miniGames, Keys.Right);
            Press(miniGames, Keys.Enter);
            // Up to 200 frames for a screen named "GameplayScreen" to appear; the memory game is
            // expected under that name.
            for (int frame = 0; frame < 200 && Screens["GameplayScreen"] == null; frame++)
                fixture.Frame();
            MemoryGameScreen memory = Assert.IsType<MemoryGameScreen>(Screens["GameplayScreen"]);
            Assert.Equal("M.1", SessionManager.CurrentSession.CurrentChallenge.ChallengeData.Name);

            // One wrong guess turns both kardz back; then each pair is matched.
            int other = memory.CardNames.ToList().FindIndex(name => name != memory.CardNames[0]);
            // Both picks share one GameTime, so they fall in the same frame.
            GameTime time = fixture.Frame();
            memory.SelectCard(time, 0);
            memory.SelectCard(time, other);
            Assert.Equal(1, memory.WrongGuesses);
            // About 1.5 s of frames (94 of 16 ms) pass before card 0 is checked as turned back.
            for (int t = 0; t < 1500; t += 16)
                fixture.Frame();
            Assert.False(memory.HiddenTowers[0].IsShown);
            for (int i = 0; i < memory.CardNames.Count; i++)
            {
                // FindLastIndex gives the card's partner. When it is the card itself, the pair was
                // matched from its first card and is skipped. For names A, B, A, B: 0 pairs with 2
                // and 1 with 3, and 2 and 3 are skipped.
                int match = memory.CardNames.ToList().FindLastIndex(name => name == memory.CardNames[i]);
                if (match == i)
                    continue;
                memory.SelectCard(time, i);
                memory.SelectCard(time, match);
            }
            // The game is already won, so a budget of 0 leaves only the wait for the prompt.
            PlayToPrompt(memory, 0, t => { });
            Assert.True(memory.HasWon);
            Assert.Equal("You Win! You matched all the Kardz!", memory.CAPTION_LEVEL_SURVIVED);

            // Enter answers the prompt. After one frame the memory screen is gone, the mini games
            // screen is on top and the session is no longer active.
            Press(memory, Keys.Enter);
            fixture.Frame();
            Assert.DoesNotContain(memory, Screens.GetScreens());
            Assert.IsType<MiniGamesScreen>(Screens.GetScreens().Last());
            Assert.False(SessionManager.IsActive);
        }

        [Fact]
        public void TheMemoryTutorialGoesOnWhenAKardIsTurnedUpAndNamesTheWrongGuessesAllowed()
        {
            // With assists on, AssistManager shows the tutorial messages checked below.
            GameOptionsManager.Options.SetAssistsOn(true);
            MemoryGameScreen memory = Play<MemoryGameScreen>(1);
            fixture.Frame();
            Assert.Equal("Match all Kardz to win the level.", AssistManager.CurrentMessage);
            // Waits up to 15 s for the tutorial to reach its message starting with "Select a
            // Kard".
            for (int t = 0; t < 15000 && !AssistManager.CurrentMessage.StartsWith("Select a Kard"); t += 16)
                fixture.Frame();
            // "You only have 7 wrong guesses": the game allows as many.
            Assert.Equal(7, memory.MaxGuesses);
            // About 3 s more before the full message is checked.
            for (int t = 0; t < 3000; t += 16)
                fixture.Frame();
            Assert.Equal("Select a Kard to turn it over", AssistManager.CurrentMessage);

            // With no arrow pressed, Enter turns over the first kard, and the tutorial moves on to
            // its message about matching.
            Press(memory, Keys.Enter);
            fixture.Frame();
            Assert.True(memory.HiddenTowers[0].IsShown);
            Assert.StartsWith("Match two Kardz", AssistManager.CurrentMessage);
        }

        [Fact]
        public void MemoryIsLostWithOneWrongGuessMoreThanAllowed()
        {
            MemoryGameScreen memory = Play<MemoryGameScreen>(1);
            int other = memory.CardNames.ToList().FindIndex(name => name != memory.CardNames[0]);
            // guess runs from 0 to MaxGuesses inclusive, so MaxGuesses + 1 wrong guesses are made:
            // 8 when 7 are allowed.
            for (int guess = 0; guess <= memory.MaxGuesses; guess++)
            {
                GameTime time = fixture.Frame();
                memory.SelectCard(time, 0);
                memory.SelectCard(time, other);
                // About 1.1 s between guesses lets the pair turn back before the next picks.
                for (int t = 0; t < 1100; t += 16)
                    fixture.Frame();
            }
            PlayToPrompt(memory, 0, t => { });
            Assert.True(IsPromptUp(memory));
            Assert.False(memory.HasWon);
        }

        /// <summary>
        /// Selects the kard's slot with E, moves the cursor to the tile with the arrows and drops
        /// the kard there with Enter, once its slot has cooled down and its energy is there.
        /// </summary>
        private void Drop(GameScreen screen, string kard, Point tile)
        {
            // E is pressed at most four times, stopping once the selected slot's Text is the kard.
            // If it is not found by then, the drop goes on with whatever slot is selected.
            for (int i = 0; i < 4 && TowerManager.SelectedTowerCard.Text != kard; i++)
                Press(screen, Keys.E);
            while (HudManager.SelectedGameTilePoint != tile)
            {
                Point at = HudManager.SelectedGameTilePoint;
                // One tile per press, X first and then Y. From (1, 1) to (4, 2) this presses Right
                // three times, then Down once.
                Press(screen, at.X < tile.X ? Keys.Right : at.X > tile.X ? Keys.Left : at.Y < tile.Y ? Keys.Down : Keys.Up);
            }
            // Enter is retried each frame for up to 10 s, so a press made before the cooldown or
            // the energy allows is tried again until a tower stands on the tile.
            for (int time = 0; time < 10000 && TowerManager.GetTowerAt(tile) == null; time += 16)
            {
                Press(screen, Keys.Enter);
                fixture.Frame();
            }
        }

        [Fact]
        public void ArcadeIsWonByItsPistolsFacingTheKatzAndLostWhenOneOverrunsTheHomeBase()
        {
            ArcadeScreen arcade = Play<ArcadeScreen>(0);
            // The pump goes down first; pistols then fill column 4 in lanes 1 to 5.
            Drop(arcade, "WaterPump", new Point(3, 2));
            for (int lane = 1; lane <= 5; lane++)
                Drop(arcade, "WaterPistol", new Point(4, lane));
            PlayToPrompt(arcade, 120000, time => { });
            Assert.True(IsPromptUp(arcade));
            Assert.True(arcade.HasWon);
            arcade.ExitScreen();

            // A fresh session with nothing dropped: the katz overrun the home base and the game is
            // lost.
            SessionManager.StartNewSession(Screens);
            arcade = Play<ArcadeScreen>(0);
            PlayToPrompt(arcade, 120000, time => { });
            Assert.True(IsPromptUp(arcade));
            Assert.True(CharacterManager.IsOverrun);
            Assert.False(arcade.HasWon);
        }

        [Fact]
        public void SplashIsWonByHittingShownKatzAndLostByMissing()
        {
            SplashGameScreen splash = Play<SplashGameScreen>(2);
            // The splash game turns on AutoReclaim in the HUD.
            Assert.True(HudManager.AutoReclaim);
            PlayToPrompt(splash, 60000, time =>
            {
                // Each frame splashes the tile under the centre of the first shown character, half
                // a tile added to its Position. With 64 by 64 tiles, a character at (128, 64) is
                // splashed at the point (160, 96).
                GameCharacter shown = splash.ShownCharacters.FirstOrDefault();
                if (shown != null)
                    splash.Splash(time, TileManager.GetGameTile(shown.Position + new Vector2(TileManager.Map.ScaledGameTileSize.X / 2, TileManager.Map.ScaledGameTileSize.Y / 2)));
            });
            Assert.True(splash.HasWon);
            Assert.Equal(3, splash.Hits);
            Assert.Equal(0, splash.Misses);
            splash.ExitScreen();

            SessionManager.StartNewSession(Screens);
            splash = Play<SplashGameScreen>(2);
            // Four splashes at tile (0, 0) in one frame are all misses. That loses the game, so a
            // budget of 0 goes straight to the wait for the prompt.
            GameTime missTime = fixture.Frame();
            for (int miss = 0; miss < 4; miss++)
                splash.Splash(missTime, new Point(0, 0));
            PlayToPrompt(splash, 0, t => { });
            Assert.True(IsPromptUp(splash));
            Assert.False(splash.HasWon);
            Assert.Equal(4, splash.Misses);
        }
    }
}
