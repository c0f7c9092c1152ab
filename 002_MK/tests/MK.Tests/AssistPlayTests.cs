/*
 * Drives the shipped stage's tutorial assists frame by frame through the shared game fixture and
 * checks that each step holds until the action it asks for. The helpers share one path for input:
 * Press feeds the top screen a key and runs a frame. RunUntil runs frames until a condition holds
 * or a time limit passes, and WaitForMessage waits on the assist's current message. Each test
 * turns assists on, selects a challenge of stage 0 and puts a GameplayScreen on the screen manager
 * before any frame runs. It then reads AssistManager, TowerManager and HudManager state to see
 * which inputs were taken or refused.
 */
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
        /// <summary>
        /// Each test instance gets its own temporary folder, named with a new GUID in plain hex
        /// digits, which is handed to PlayAs and later to EndPlay.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "mk-assist-" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// xUnit builds a new instance for every test, so each test starts playing as Ann in a
        /// fresh folder, and Dispose ends that play with the same folder.
        /// </summary>
        public AssistPlayTests(GameFixture fixture)
        {
            this.fixture = fixture;
            fixture.PlayAs("Ann", folder);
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
        /// Counts 16 ms of time per frame and checks the condition before each frame, so a limit of
        /// 20000 ms allows at most 1250 frames and a condition already true runs none.
        /// </summary>
        private void RunUntil(Func<bool> done, int milliseconds)
        {
            for (int time = 0; time < milliseconds && !done(); time += 16)
                fixture.Frame();
        }

        /// <summary>
        /// The top screen gets an input with no key and then one with the key, so the keyed input
        /// always follows a state without it; one frame then lets the game act on it.
        /// </summary>
        private void Press(Keys key)
        {
            GameScreen top = Screens.GetScreens().Last();
            top.HandleInput(fixture.Press());
            top.HandleInput(fixture.Press(key));
            fixture.Frame();
        }

        /// <summary>
        /// Fails through Assert.StartsWith if the message has not appeared within 20 s; the null
        /// check keeps StartsWith off a missing message while waiting.
        /// </summary>
        private void WaitForMessage(string start)
        {
            RunUntil(() => AssistManager.CurrentMessage != null && AssistManager.CurrentMessage.StartsWith(start), 20000);
            Assert.StartsWith(start, AssistManager.CurrentMessage);
        }

        [Fact]
        public void TheTutorialGoesOnOnlyByDroppingAKardThenSelectingDaBombAndDroppingItOnThatKard()
        {
            // Stage 0, challenge 3 is the tutorial challenge named T.1, as the assertion below
            // checks.
            GameOptionsManager.Options.SetAssistsOn(true);
            SessionManager.CurrentSession.SelectChallenge(0, 3);
            Screens.AddScreen(new GameplayScreen());
            fixture.Frame();
            Assert.Equal("T.1", SessionManager.CurrentSession.CurrentChallenge.ChallengeData.Name);
            Assert.StartsWith("The guys from R&D", AssistManager.CurrentMessage);

            // A kard must be placed: DaBomb is refused, any kard on an open tile goes on.
            WaitForMessage("A new Kard will be tumbled");
            // While a kard drop is asked, X must not select DaBomb.
            Press(Keys.X);
            Assert.False(TowerManager.IsBombSelected);
            Press(Keys.Right);
            // Each pass moves right, presses E and tries a drop with Enter, until the kard step's
            // message is gone; a drop on a taken tile just leads to the next pass.
            RunUntil(() =>
            {
                Press(Keys.Right);
                Press(Keys.E);
                Press(Keys.Enter);
                return AssistManager.CurrentMessage == null || !AssistManager.CurrentMessage.StartsWith("A new Kard");
            }, 20000);
            // The last active tower is the kard just dropped, and its tile is where DaBomb must
            // later go.
            Point kard = TowerManager.ActiveTowers.Last().GameTile;

            // DaBomb must be selected: kardz, the cursor and drops are refused until it is.
            WaitForMessage("Press X to select DaBomb");
            Point cursor = HudManager.SelectedGameTilePoint;
            int selected = TowerManager.SelectedTowerCardIndex;
            Press(Keys.Down);
            Press(Keys.E);
            Assert.Equal(cursor, HudManager.SelectedGameTilePoint);
            Assert.Equal(selected, TowerManager.SelectedTowerCardIndex);
            // An empty rectangle shows no drop area is required yet, because DaBomb is not
            // selected.
            Assert.Equal(Rectangle.Empty, AssistManager.HUDRequireTowerDropArea);
            Press(Keys.X);
            Assert.True(TowerManager.IsBombSelected);

            // DaBomb must go on the kard placed: it cannot be let go, nor dropped elsewhere.
            fixture.Frame();
            // Once DaBomb is selected, the required area is the single tile of the kard, as a
            // rectangle one tile wide and high.
            Assert.Equal(new Rectangle(kard.X, kard.Y, 1, 1), AssistManager.HUDRequireTowerDropArea);
            Press(Keys.X);
            Assert.True(TowerManager.IsBombSelected);
            // Moves one tile off the kard, up unless the kard is on the top row, so the cursor
            // stays on the map and the drop there is refused.
            Press(kard.Y > 0 ? Keys.Up : Keys.Down);
            Press(Keys.Enter);
            Assert.False(TowerManager.IsDaBombDropped);
            Assert.NotNull(AssistManager.CurrentMessage);
            // The opposite key brings the cursor back onto the kard's tile.
            Press(kard.Y > 0 ? Keys.Down : Keys.Up);
            Assert.Equal(kard, HudManager.SelectedGameTilePoint);
            Press(Keys.Enter);
            fixture.Frame();

            // With the bomb dropped the tutorial is complete, its message is cleared and tower,
            // bomb and tile selection are allowed again.
            Assert.True(TowerManager.IsDaBombDropped);
            Assert.True(AssistManager.IsComplete);
            Assert.Null(AssistManager.CurrentMessage);
            Assert.True(AssistManager.HUDAllowTowerSelect && AssistManager.HUDAllowBombSelect && AssistManager.HUDAllowTileSelect);
        }

        [Fact]
        public void ATimedStepGoesOnAfterItsWaitThoughUpdatesOutnumberDraws()
        {
            // Challenge 1 of stage 0 is the first tutorial, whose first step is timed.
            GameOptionsManager.Options.SetAssistsOn(true);
            SessionManager.CurrentSession.SelectChallenge(0, 1);
            Screens.AddScreen(new GameplayScreen());
            // Its first step has ten words of 150 ms: 1500 ms; three updates run to a draw, as
            // under a slow renderer.
            for (int time = 0; time < 1600; time += 48)
            {
                // The clock counts 48 ms for each pass of three updates and a draw; at 1392 ms,
                // checked before that pass's updates, the 1500 ms wait has not run out, so the
                // first message must still show.
                if (time == 1392)
                    Assert.StartsWith("First you need a Wind Mill", AssistManager.CurrentMessage);
                for (int update = 0; update < 3; update++)
                    Screens.Update(fixture.Press());
                Screens.Draw(new GameTime());
            }
            // The last pass starts at 1584 ms, so the loop counts 1632 ms in all, past the 1500 ms
            // wait, and the step must have gone on.
            Assert.StartsWith("Drop the Wind Mill", AssistManager.CurrentMessage);
        }
            /// <summary>
        /// Moves the HUD's cursor with the arrow keys, as a player does.
        /// </summary>
        private void MoveTo(Point tile)
        {
            // At most 40 presses; the loop stops early once the cursor is on the tile.
            for (int i = 0; i < 40 && HudManager.SelectedGameTilePoint != tile; i++)
            {
                Point at = HudManager.SelectedGameTilePoint;
                // Fixes X first, then Y, with Down for a larger Y; from (0, 0) to (3, 2) that is
                // Right three times, then Down twice.
                Press(at.X < tile.X ? Keys.Right : at.X > tile.X ? Keys.Left : at.Y < tile.Y ? Keys.Down : Keys.Up);
            }
        }

        [Fact]
        public void TheFirstTutorialHoldsTheKatzWhileTheWindMillGoesOnThePuddleAndTheWindCapturedOnTheMill()
        {
            GameOptionsManager.Options.SetAssistsOn(true);
            // The challenge named 1.1 starts with the WindMill kard already selected.
            SessionManager.CurrentSession.SelectChallenge(0, 1);
            Screens.AddScreen(new GameplayScreen());
            fixture.Frame();
            Assert.Equal("1.1", SessionManager.CurrentSession.CurrentChallenge.ChallengeData.Name);
            Assert.Equal("WindMill", TowerManager.SelectedTowerCard.Text);

            // The wind mill must go on the puddle: another kard is not selected, another tile not taken.
            WaitForMessage("Drop the Wind Mill");
            // While the drop is asked, the katz are held in the PAUSE state; they go back to NONE
            // once the water tank message shows.
            Assert.Equal(AssistManager.AssistStateOptions.PAUSE, AssistManager.CharacterAssistState);
            Point puddle = new Point(3, 2);
            Assert.Equal(new Rectangle(3, 2, 1, 1), AssistManager.HUDRequireTowerDropArea);
            Press(Keys.E);
            Assert.Equal("WindMill", TowerManager.SelectedTowerCard.Text);
            // A drop on (3, 4), outside the required area, leaves only the one tower already on
            // the map.
            MoveTo(new Point(3, 4));
            Press(Keys.Enter);
            Assert.Single(TowerManager.ActiveTowers);
            MoveTo(puddle);
            Press(Keys.Enter);
            Assert.Equal(2, TowerManager.ActiveTowers.Count);

            // A wind that flies by uncaptured asks again; the next one is captured on its tile.
            WaitForMessage("Good!  Now capture the wind");
            Assert.True(AssistManager.HUDRequireCaptureWind);
            // The first wind to come is left to fly by, which brings the message that asks again.
            RunUntil(() => TowerManager.ActiveWind.Count > 0, 6000);
            WaitForMessage("If you miss the wind");
            RunUntil(() => TowerManager.ActiveWind.Count > 0, 6000);
            global::MK.Items.Wind wind = TowerManager.ActiveWind[0];
            // Four tiles lower in X on the wind's row; the test waits there for the wind to
            // arrive, then presses Enter on it.
            Point ahead = new Point(wind.GameTile.X - 4, wind.GameTile.Y);
            MoveTo(ahead);
            RunUntil(() => wind.GameTile == ahead, 5000);
            Press(Keys.Enter);
            Assert.NotNull(TowerManager.CapturedWind);

            // The wind goes only on the mill; then the katz come on again.
            WaitForMessage("Drop the wind on the Wind Mill");
            Assert.True(AssistManager.HUDRequireDropWind);
            // The tile next to the puddle is not the mill's, so the wind stays captured there.
            MoveTo(new Point(4, 2));
            Press(Keys.Enter);
            Assert.NotNull(TowerManager.CapturedWind);
            MoveTo(puddle);
            Press(Keys.Enter);
            Assert.Null(TowerManager.CapturedWind);
            WaitForMessage("The Water Tank generates");
            Assert.Equal(AssistManager.AssistStateOptions.NONE, AssistManager.CharacterAssistState);
            // With the katz running again, water shows up within 3 s.
            RunUntil(() => TowerManager.AvailableWater > 0, 3000);
            Assert.True(TowerManager.AvailableWater > 0);
        }
    }
}
