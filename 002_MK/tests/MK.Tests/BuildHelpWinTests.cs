/*
 * Plays the tower select screen's R&D board, the main menu's help and the stage's last challenge
 * through the screen stack, sending keys to the topmost screen that is not exiting. Each test
 * plays as Ida in its own temporary folder, and the ProfileState from PlayAs is kept to check and
 * set the player's coin. BuyFirstIdea walks from the challenges list to the board and confirms
 * buying its first idea. The tests compare coin, inventory and kard lists before and after, and
 * the saved profile with the live one. The win test turns trial simulation off only inside its try
 * and turns it back on in its finally.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Input;
using RALLARIO.Common.Define.Content;
using Xunit;
using MK.Characters;
using MK.Managers;
using MK.Storage;
using MK.Views;
using CALNELIA.Managers;
using CALNELIA.Storage;
using CALNELIA.Views;

namespace MK.Tests
{
    /// <summary>
    /// R&amp;D bought from the tower select screen, the help's two books, and the game won.
    /// </summary>
    [Collection("Play")]
    public class BuildHelpWinTests : IDisposable
    {
        private readonly GameFixture fixture;
        private readonly string folder = Path.Combine(Path.GetTempPath(), "mk-build-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The live profile that PlayAs returns; tests set its coin before buying and compare the
        /// saved copy against it.
        /// </summary>
        private readonly ProfileState profile;

        public BuildHelpWinTests(GameFixture fixture)
        {
            this.fixture = fixture;
            profile = fixture.PlayAs("Ida", folder);
        }

        public void Dispose()
        {
            fixture.EndPlay(folder);
        }

        private ScreenManager Screens
        {
            get { return fixture.Game.ScreenManager; }
        }

        private GameScreen Top
        {
            // Screens that are exiting are passed over, so a screen closed by Escape is no longer
            // taken as the top.
            get { return Screens.GetScreens().Last(screen => !screen.IsExiting); }
        }

        private void Press(Keys key)
        {
            // The no-key input comes before the keyed one, and a frame follows, so the screen acts
            // on the key before the next press.
            Top.HandleInput(fixture.Press());
            Top.HandleInput(fixture.Press(key));
            fixture.Frame();
        }

        /// <summary>
        /// From the challenges to the first challenge's tower select, Y to the R&amp;D board, X on
        /// the first idea, A for Yes.
        /// </summary>
        private TowerSelectScreen BuyFirstIdea()
        {
            Screens.AddScreen(new ChallengesScreen());
            // Enter picks the first challenge in the list, which opens exactly one
            // TowerSelectScreen.
            Press(Keys.Enter);
            TowerSelectScreen select = Assert.Single(Screens.GetScreens().OfType<TowerSelectScreen>());
            Press(Keys.Y);
            BuildScreen build = Assert.IsType<BuildScreen>(Top);
            Assert.Equal("WindMill", build.AvailableCards.First().Text);
            // X on the first idea opens the blueprint popup, and Enter answers Yes to it.
            Press(Keys.X);
            Assert.IsType<BlueprintPopup>(Top);
            Press(Keys.Enter);
            // The tower select screen is returned so tests can check the kardz it offers after the
            // purchase.
            return select;
        }

        [Fact]
        public void AnIdeaBoughtOnTheBoardCostsItsValueInCoinAndJoinsTheKardzOnTowerSelect()
        {
            profile.Player.GameCoin = 50;
            TowerSelectScreen select = BuyFirstIdea();

            // Starting from 50 coin and ending at 30 means the WindMill idea costs 20.
            Assert.Equal(30, profile.Player.GameCoin);
            Assert.Contains("WindMill", profile.Player.InventoryContentNames);
            Assert.Contains(select.AvailableCards, card => card.Text == "WindMill");
            BuildScreen build = Assert.IsType<BuildScreen>(Top);
            // A bought idea leaves the board's list and joins the tower select's kardz.
            Assert.DoesNotContain(build.AvailableCards, card => card.Text == "WindMill");

            // The purchase is saved with the profile.
            ProfileState saved = StorageManager.GetSavedProfiles().Single(p => p.ProfileName == "Ida");
            Assert.Equal(30, saved.Player.GameCoin);
            Assert.Contains("WindMill", saved.Player.InventoryContentNames);

            // Escape closes the board and leaves the tower select on top.
            Press(Keys.Escape);
            Assert.IsType<TowerSelectScreen>(Top);
        }

        [Fact]
        public void AnIdeaCostingMoreCoinThanThePlayerHasIsRefused()
        {
            // 19 coin is one short of the 20 the WindMill costs, so the purchase must be refused.
            profile.Player.GameCoin = 19;
            TowerSelectScreen select = BuyFirstIdea();

            Assert.Equal(19, profile.Player.GameCoin);
            // The inventory list may be null when nothing was ever bought, so an empty list stands
            // in for the check.
            Assert.DoesNotContain("WindMill", profile.Player.InventoryContentNames ?? new System.Collections.Generic.List<string>());
            Assert.DoesNotContain(select.AvailableCards, card => card.Text == "WindMill");
            Assert.Contains(Assert.IsType<BuildScreen>(Top).AvailableCards, card => card.Text == "WindMill");
        }

        [Fact]
        public void HelpFromTheMainMenuListsTheShippedKardzAndKatzOfItsData()
        {
            fixture.ShowAlone(new MainMenuScreen());
            fixture.Frame();
            // Two Up presses from the main menu's first entry reach the help entry.
            Press(Keys.Up);
            Press(Keys.Up);
            Press(Keys.Enter);
            HelpScreen help = Assert.IsType<HelpScreen>(Top);

            // The help data is loaded straight from content, so the screen's kardz are checked
            // against what the game ships.
            KatzAndKardz data = fixture.Game.Content.Load<KatzAndKardz>("Content\\Help\\KatzAndKardz");
            // The help must list the kardz in the same order as the data.
            Assert.Equal(data.KardzHelpItems.Select(kard => kard.Name), help.AvailableCards.Select(card => card.Text));
            foreach (KardzHelp kard in data.KardzHelpItems)
                Assert.Equal(kard.Name, ContentCacheManager.GetItemContent(kard.Name).Name);
            Assert.Equal(new[] { "WalkingKatz", "FlyingKatz" }, data.KatzHelpItems.Select(katz => katz.Name));
            foreach (KatzHelp katz in data.KatzHelpItems)
                Assert.Equal(katz.Name, fixture.Game.Content.Load<OpponentContent>("Content\\Characters\\" + katz.Name).Name);

            // E, Right and Enter open something over the help, and the first Escape must close
            // only that, leaving the help on top.
            Press(Keys.E);
            Press(Keys.Right);
            Press(Keys.Enter);
            Press(Keys.Escape);
            Assert.Same(help, Top);
            Press(Keys.Escape);
            // The second Escape starts the help's exit, so it is flagged as exiting.
            Assert.True(help.IsExiting);
        }

        [Fact]
        public void TheChallengesHoldNoMiniGamesAndWinningTheirLastOneWinsTheGameWithAllItsCoin()
        {
            GameOptionsManager.Options.SetAssistsOn(false);
            // Trial simulation is turned off so that challenges past the free ones can be played.
            Guide.SimulateTrialMode = false;
            try
            {
                SessionState session = SessionManager.CurrentSession;
                Screens.AddScreen(new ChallengesScreen());
                fixture.Frame();
                // E and four Rights bring the selection to the last challenge of stage 0, which
                // the asserts check by index.
                foreach (Keys key in new[] { Keys.E, Keys.Right, Keys.Right, Keys.Right, Keys.Right, Keys.Enter })
                    Press(key);
                Assert.Equal(0, session.CurrentStageIndex);
                Assert.Equal(session.Stages[0].ChallengeStates.Count - 1, session.Stages[0].CurrentChallengeIndex);
                Assert.IsType<TowerSelectScreen>(Top);

                SessionManager.LoadChallenge();
                SessionManager.StartChallenge();
                // Runs up to 300000 ms of 16 ms updates, at most 18750, and calls Damage with
                // -1000 on each katz not yet destroyed every update until the HUD completes.
                for (int time = 0; time < 300000 && !HudManager.IsCompleting; time += 16)
                {
                    GameTime gameTime = new GameTime(TimeSpan.FromMilliseconds(time), TimeSpan.FromMilliseconds(16));
                    SessionManager.Update(gameTime);
                    foreach (GameCharacter katz in CharacterManager.Characters.Where(katz => !katz.IsDestroyed))
                        katz.Damage(gameTime, -1000);
                }
                Assert.True(HudManager.HasWon);
                Assert.True(session.IsGameWon);
                // The collars left on the map are claimed at the end, and their coin is the player's too.
                Assert.Empty(CharacterManager.ActiveClaims);
                // Claims left on the map are taken at the end, so none remain and the reclaimed
                // amount is positive.
                Assert.True(HudManager.ReclaimedAmount > 0);
                Assert.Equal(session.CurrentChallenge.GameCoin, profile.Player.GameCoin);

                Screens.AddScreen(new CardsScreen(true));
                // Up to ten Enter presses move through the cards screen until the win screen comes
                // up.
                for (int i = 0; i < 10 && !(Top is WinScreen); i++)
                    Press(Keys.Enter);
                Assert.IsType<WinScreen>(Top);
                // The saved profile holds the same coin as the live one, so the win was saved.
                Assert.Equal(profile.Player.GameCoin, StorageManager.GetSavedProfiles().Single(p => p.ProfileName == "Ida").Player.GameCoin);
                Press(Keys.Escape);
                Assert.IsType<MainMenuScreen>(Assert.Single(Screens.GetScreens()));
            }
            finally
            {
                // Turned back on even when an assert fails, so later tests in the shared game run
                // in trial mode again.
                Guide.SimulateTrialMode = true;
            }
        }
    }
}
