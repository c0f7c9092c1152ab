using System;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Xunit;
using MK.Managers;
using MK.Storage;
using MK.Views;
using CALNELIA.Managers;
using CALNELIA.Storage;
using CALNELIA.Views;

namespace MK.Tests
{
    /// <summary>
    /// The assists of the stage's tutorial challenge: its checkpoints go on only by the actions
    /// they ask, while the HUD refuses the others.
    /// </summary>
    [Collection("Play")]
    public class AssistPlayTests : IDisposable
    {
        private readonly GameFixture fixture;
        private readonly string folder = Path.Combine(Path.GetTempPath(), "mk-assist-" + Guid.NewGuid().ToString("N"));

        public AssistPlayTests(GameFixture fixture)
        {
            this.fixture = fixture;
            Environment.SetEnvironmentVariable(StorageManager.SaveFolderVariable, folder);
            StorageManager.IsNoSaveSelected = false;
            StorageManager.LoadGameState();
            SessionManager.StartNewSession(Screens);
            ProfileState profile = new ProfileState();
            profile.SetProfileName("Ann");
            profile.Player.PlayerName = "Ann";
            StorageManager.SetCurrentProfile(profile);
            SessionManager.SetProfile(profile);
            profile.Resume();
            TowerManager.ChosenCards.Clear();
        }

        public void Dispose()
        {
            SessionManager.EndGame();
            foreach (GameScreen screen in Screens.GetScreens())
                Screens.RemoveScreen(screen);
            Screens.AddScreen(new MainMenuScreen());
            StorageManager.SetCurrentProfile(null);
            Environment.SetEnvironmentVariable(StorageManager.SaveFolderVariable, null);
            if (Directory.Exists(folder))
                Directory.Delete(folder, true);
        }

        private ScreenManager Screens
        {
            get { return fixture.Game.ScreenManager; }
        }

        private void Frame()
        {
            GameTime time = fixture.Press();
            Screens.Update(time);
            Screens.Draw(time);
        }

        private void RunUntil(Func<bool> done, int milliseconds)
        {
            for (int time = 0; time < milliseconds && !done(); time += 16)
                Frame();
        }

        private void Press(Keys key)
        {
            GameScreen top = Screens.GetScreens().Last();
            top.HandleInput(fixture.Press());
            top.HandleInput(fixture.Press(key));
            Frame();
        }

        private void WaitForMessage(string start)
        {
            RunUntil(() => AssistManager.CurrentMessage != null && AssistManager.CurrentMessage.StartsWith(start), 20000);
            Assert.StartsWith(start, AssistManager.CurrentMessage);
        }

        [Fact]
        public void TheTutorialGoesOnOnlyByDroppingAKardThenSelectingDaBombAndDroppingItOnThatKard()
        {
            GameOptionsManager.Options.SetAssistsOn(true);
            SessionManager.CurrentSession.SelectChallenge(0, 3);
            Screens.AddScreen(new GameplayScreen());
            Frame();
            Assert.Equal("T.1", SessionManager.CurrentSession.CurrentChallenge.ChallengeData.Name);
            Assert.StartsWith("The guys from R&D", AssistManager.CurrentMessage);

            // A kard must be placed: DaBomb is refused, any kard on an open tile goes on.
            WaitForMessage("A new Kard will be tumbled");
            Press(Keys.X);
            Assert.False(TowerManager.IsBombSelected);
            Press(Keys.Right);
            RunUntil(() =>
            {
                Press(Keys.Right);
                Press(Keys.E);
                Press(Keys.Enter);
                return AssistManager.CurrentMessage == null || !AssistManager.CurrentMessage.StartsWith("A new Kard");
            }, 20000);
            Point kard = TowerManager.ActiveTowers.Last().GameTile;

            // DaBomb must be selected: kardz, the cursor and drops are refused until it is.
            WaitForMessage("Press X to select DaBomb");
            Point cursor = HudManager.SelectedGameTilePoint;
            int selected = TowerManager.SelectedTowerCardIndex;
            Press(Keys.Down);
            Press(Keys.E);
            Assert.Equal(cursor, HudManager.SelectedGameTilePoint);
            Assert.Equal(selected, TowerManager.SelectedTowerCardIndex);
            Assert.Equal(Rectangle.Empty, AssistManager.HUDRequireTowerDropArea);
            Press(Keys.X);
            Assert.True(TowerManager.IsBombSelected);

            // DaBomb must go on the kard placed: it cannot be let go, nor dropped elsewhere.
            Frame();
            Assert.Equal(new Rectangle(kard.X, kard.Y, 1, 1), AssistManager.HUDRequireTowerDropArea);
            Press(Keys.X);
            Assert.True(TowerManager.IsBombSelected);
            Press(kard.Y > 0 ? Keys.Up : Keys.Down);
            Press(Keys.Enter);
            Assert.False(TowerManager.IsDaBombDropped);
            Assert.NotNull(AssistManager.CurrentMessage);
            Press(kard.Y > 0 ? Keys.Down : Keys.Up);
            Assert.Equal(kard, HudManager.SelectedGameTilePoint);
            Press(Keys.Enter);
            Frame();

            Assert.True(TowerManager.IsDaBombDropped);
            Assert.True(AssistManager.IsComplete);
            Assert.Null(AssistManager.CurrentMessage);
            Assert.True(AssistManager.HUDAllowTowerSelect && AssistManager.HUDAllowBombSelect && AssistManager.HUDAllowTileSelect);
        }
    }
}
