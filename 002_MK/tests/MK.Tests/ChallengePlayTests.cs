/*
 * Plays the shipped stage's challenges through the game's screens, session and managers, and
 * checks challenge state, group and spawn logic and path finding. Tests that need the whole game
 * share one GameFixture through the Play collection, and all test collections run one at a time.
 * The constructor starts a new session with assists off, and Dispose ends the game and leaves only
 * the main menu. Some tests go through GameplayScreen frame by frame; others call SessionManager,
 * ChallengeState, CharacterManager or TileManager directly with 16 ms GameTimes or hand-built
 * challenges and groups.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using RALLARIO.Common.Define.Content;
using Xunit;
using MK.Characters;
using MK.Managers;
using MK.Storage;
using MK.Views;
using CALNELIA.Managers;
using CALNELIA.Views;
using Status = MK.Storage.ChallengeState.ChallengeStatusOption;

// One game at a time: each collection of tests runs its own.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MK.Tests
{
    /// <summary>
    /// A game of its own, not the one the start's tests leave.
    /// </summary>
    [CollectionDefinition("Play")]
    public class PlayCollection : ICollectionFixture<GameFixture> { }

    /// <summary>
    /// The challenges of the shipped stage, chosen and played through the game's screens and its
    /// session, frame by frame.
    /// </summary>
    [Collection("Play")]
    public class ChallengePlayTests : IDisposable
    {
        private readonly GameFixture fixture;

        public ChallengePlayTests(GameFixture fixture)
        {
            this.fixture = fixture;
            // A new session for each test, since xUnit builds a new instance for each one.
            SessionManager.StartNewSession(Screens);
            // The tutorials' assists hold the HUD and the katz; these tests play without them.
            GameOptionsManager.Options.SetAssistsOn(false);
        }

        /// <summary>
        /// Ends what a test left on and leaves the main menu alone on the screen, as the start does.
        /// </summary>
        public void Dispose()
        {
            SessionManager.EndGame();
            fixture.ShowAlone(new MainMenuScreen());
        }

        private ScreenManager Screens
        {
            get { return fixture.Game.ScreenManager; }
        }

        private void RunFor(int milliseconds)
        {
            for (int time = 0; time < milliseconds; time += 16)
                fixture.Frame();
        }

        /// <summary>
        /// The keys go to the given screen rather than the top, and no frame runs, so callers
        /// decide when the game updates.
        /// </summary>
        private void Press(GameScreen screen, Keys key)
        {
            screen.HandleInput(fixture.Press());
            screen.HandleInput(fixture.Press(key));
        }

        private static ChallengeState Current
        {
            get { return SessionManager.CurrentSession.CurrentChallenge; }
        }

        /// <summary>
        /// The stage's challenge of that index on the game play screen, loaded and started.
        /// </summary>
        private GameplayScreen Play(int challengeIndex)
        {
            // Stage 0 is the only stage used; the index picks its challenge before the gameplay
            // screen is added.
            SessionManager.CurrentSession.SelectChallenge(0, challengeIndex);
            GameplayScreen gameplay = new GameplayScreen();
            Screens.AddScreen(gameplay);
            return gameplay;
        }

        [Fact]
        public void AFreeChallengeChosenLoadsItsMapAndOnePastTheFreeOnesAsksToBuyTheGame()
        {
            ChallengesScreen challenges = new ChallengesScreen();
            Screens.AddScreen(challenges);
            // The fourth Right goes one past the free challenges, so Enter there must not open a
            // loading screen.
            foreach (Keys key in new[] { Keys.Right, Keys.Right, Keys.Right, Keys.Right, Keys.Enter })
                Press(challenges, key);
            Assert.Null(Screens["LoadingScreen"]);

            // One step back lands on a free challenge, which opens the loading screen at once.
            Press(challenges, Keys.Left);
            Press(challenges, Keys.Enter);
            Assert.NotNull(Screens["LoadingScreen"]);
            // At most 200 frames for loading to put the gameplay screen up.
            for (int frame = 0; frame < 200 && Screens["GameplayScreen"] == null; frame++)
                fixture.Frame();

            Assert.NotNull(Screens["GameplayScreen"]);
            Assert.DoesNotContain(challenges, Screens.GetScreens());
            Assert.Equal("T.1", Current.ChallengeData.Name);
            Assert.Equal("Backyard", TileManager.Map.MapData.Name);
        }

        [Fact]
        public void WhilePausedTheKatzStandAndTheirClockStopsThenTheyWalkOn()
        {
            GameplayScreen gameplay = Play(0);
            // Waits up to 10000 ms for the second katz to appear.
            for (int time = 0; time < 10000 && CharacterManager.Characters.Count < 2; time += 16)
                fixture.Frame();
            // The wait for the third katz begins: 2.5 to 3.5 seconds.
            fixture.Frame();
            GameCharacter katz = CharacterManager.Characters.First();
            Vector2 position = katz.Position;
            TimeSpan timer = Current.ChallengeTimer;

            Press(gameplay, Keys.Escape);
            GameScreen pause = Screens["PauseScreen"];
            Assert.NotNull(pause);
            // Four seconds paused is more than the third katz's longest wait of 3.5 s, so with the
            // clock stopped the count must stay at 2.
            RunFor(4000);
            Assert.Equal(position, katz.Position);
            Assert.Equal(timer, Current.ChallengeTimer);
            Assert.Equal(2, CharacterManager.Characters.Count);

            Press(pause, Keys.Escape);
            fixture.Frame();
            // Right after the pause ends, the third katz still has not come, because its wait did
            // not run while paused.
            Assert.Equal(2, CharacterManager.Characters.Count);
            RunFor(500);
            Assert.Null(Screens["PauseScreen"]);
            // After 500 ms of play, the katz has moved to a lower X and the challenge clock has
            // gone on.
            Assert.True(katz.Position.X < position.X);
            Assert.True(Current.ChallengeTimer > timer);
        }

        [Fact]
        public void AKatzThatWalksItsLaneIntoTheHomeBaseOverrunsItAndTheEndPromptLeadsBackToTheChallenges()
        {
            GameplayScreen gameplay = Play(0);
            // With no towers placed, up to 60000 ms pass until a katz reaches the home base and
            // the HUD completes.
            for (int time = 0; time < 60000 && !HudManager.IsCompleting; time += 16)
                fixture.Frame();

            Assert.Equal(Status.ObjectiveFailed, Current.Status);
            Assert.True(CharacterManager.IsOverrun);
            Assert.False(HudManager.HasWon);

            // The first Enter does not close the game yet; the prompt takes it only after the 3000
            // ms wait.
            Press(gameplay, Keys.Enter);
            Assert.Contains(gameplay, Screens.GetScreens());
            RunFor(3000);
            Press(gameplay, Keys.Enter);
            RunFor(1000);
            Assert.DoesNotContain(gameplay, Screens.GetScreens());
            Assert.IsType<ChallengesScreen>(Screens.GetScreens().Last());
            // Leaving the end prompt returns to the challenges list, and the session's game state
            // becomes inactive.
            Assert.Equal(SessionManager.GameStateOption.Inactive, SessionManager.GameState);
        }

        [Fact]
        public void AChallengeIsWonWhenEveryKatzOfEveryGroupHasDisapurred()
        {
            int groupsActivated = 0;
            GroupActivatedHandler countGroup = () => groupsActivated++;
            // The counter is subscribed before loading, so it also counts the first group.
            CharacterManager.SubscribeGroupActivated(countGroup);
            SessionManager.CurrentSession.SelectChallenge(0, 1);
            SessionManager.LoadChallenge();
            SessionManager.StartChallenge();

            // Each katz is hurt past its durability as soon as it comes, as a tower would.
            for (int time = 0; time < 120000 && !HudManager.IsCompleting; time += 16)
            {
                GameTime gameTime = new GameTime(TimeSpan.FromMilliseconds(time), TimeSpan.FromMilliseconds(16));
                SessionManager.Update(gameTime);
                foreach (GameCharacter katz in CharacterManager.Characters.Where(katz => !katz.IsDestroyed))
                    katz.Damage(gameTime, -100);
            }
            // Unsubscribed so that later tests in the shared game do not keep adding to this
            // counter.
            CharacterManager.UnsubscribeGroupActivated(countGroup);

            Assert.Equal(Status.ObjectiveComplete, Current.Status);
            Assert.True(HudManager.HasWon);
            // Challenge 1 has two groups making eight katz in all, and its points show as 80.
            Assert.Equal(2, groupsActivated);
            Assert.Equal(8, CharacterManager.CreatedCharacters.Count);
            Assert.Equal("80", SessionManager.GetGamePointText());
        }

        private static GroupRequirement Group(int weight)
        {
            GroupRequirement group = new GroupRequirement();
            // Minimum and Maximum are the same, so the group's weight is always exactly that
            // number.
            group.WeightRange = new Int32Range { Minimum = weight, Maximum = weight };
            // A fixed 100 delay before the group spawns.
            group.SpawnDelay = new Int32Range { Minimum = 100, Maximum = 100 };
            return group;
        }

        [Fact]
        public void TheGroupNamedAsNextComesBeforeTheChallengesNextGroup()
        {
            Challenge challenge = new Challenge();
            GroupRequirement first = Group(1), chained = Group(2), second = Group(3);
            // The chained group is reachable only through NextGroup, not from the challenge's own
            // list.
            first.NextGroup = chained;
            challenge.GroupRequirements.AddRange(new[] { first, second });
            ChallengeState state = new ChallengeState(challenge);

            List<GroupRequirement> taken = new List<GroupRequirement>();
            // Takes groups until none are left: first, then its chained group, then the list's
            // second.
            while (state.HasMoreGroups)
                taken.Add(state.TakeNextGroup());
            Assert.Equal(new[] { first, chained, second }, taken);
            // Once every group is taken, TakeNextGroup returns null.
            Assert.Null(state.TakeNextGroup());
        }

        [Fact]
        public void AGroupBringsKatzUntilItsWeightIsReachedTheFirstOpeningIt()
        {
            GroupRequirement group = Group(5);
            group.Characters.Add(new WeightedChallengeRequirement { ContentName = "FlyingKatz", Weight = 2 });

            // Two FlyingKatz of weight 2 make 4; a third would pass the weight of 5, so two spawns
            // are listed, and only the first is marked true as opening the group.
            CharacterManager.LoadGroup(group);
            Assert.Equal(new[] { true, false }, CharacterManager.SpawnsToCreate.Select(spawn => spawn.Key));
            Assert.All(CharacterManager.SpawnsToCreate, spawn => Assert.Equal("FlyingKatz", spawn.Value));

            group.FillToWeight = true;
            // With FillToWeight set, a third katz is added, reaching 6, past the weight of 5.
            CharacterManager.LoadGroup(group);
            Assert.Equal(3, CharacterManager.SpawnsToCreate.Count);
        }

        [Fact]
        public void AWalkingPathKeepsToItsLaneAndStepsAroundWhatBlocksIt()
        {
            // Backyard is loaded without a game running; the null argument is passed as it stands.
            MapManager.LoadContent("Backyard", null);

            List<Point> open = TileManager.FindPath(new Point(19, 1), new Point(0, 1), TileManager.MapLevelIndex);
            // The path leaves out the start tile, so going from x = 19 to x = 0 on a clear lane
            // gives 19 tiles, x = 18 down to 0.
            Assert.Equal(Enumerable.Range(0, 19).Reverse().Select(x => new Point(x, 1)), open);

            // The rock at (10, 3) blocks the middle lane: two steps more, back in the lane at once.
            List<Point> around = TileManager.FindPath(new Point(19, 3), new Point(0, 3), TileManager.MapLevelIndex);
            // Row 3 from 18 to 11 is 8 tiles, then (11, 2), (10, 2) and (9, 2), then row 3 from 9
            // to 0 is 10 tiles: 21 in all, two more than the clear lane.
            Assert.Equal(21, around.Count);
            Assert.Equal(new Point(0, 3), around.Last());
            Assert.DoesNotContain(new Point(10, 3), around);
            Assert.Equal(new[] { new Point(11, 2), new Point(10, 2), new Point(9, 2) }, around.Where(tile => tile.Y != 3));

            // A path that starts on the rock, or aims at a goal off its lane, comes back null.
            Assert.Null(TileManager.FindPath(new Point(10, 3), new Point(0, 3), TileManager.MapLevelIndex));
            Assert.Null(TileManager.FindPath(new Point(19, 3), new Point(0, 0), TileManager.MapLevelIndex));
        }

        /// <summary>
        /// The status of a timed challenge with a group still to come, run until its time is up.
        /// </summary>
        private static Status RunOutOfTime(Challenge.ChallengeIntent intent)
        {
            Challenge challenge = new Challenge();
            challenge.Intent = intent;
            // The time limit is 1000 ms, and the single group is never spawned here, so it is
            // still to come when time runs out.
            challenge.TimeRequirement = 1000;
            challenge.GroupRequirements.Add(Group(1));
            ChallengeState state = new ChallengeState(challenge);
            state.Start();

            int time = 0;
            // Only the challenge state is updated, in 16 ms steps, until it leaves play or 2000 ms
            // have passed.
            for (; time <= 2000 && state.Status != Status.OutOfTime && state.Status != Status.ObjectiveComplete; time += 16)
                state.Update(new GameTime(TimeSpan.FromMilliseconds(time), TimeSpan.FromMilliseconds(16)));
            Assert.InRange(time, 1000, 1024);
            // 63 updates of 16 ms make 1008 ms, the first total at or past 1000, so the loop stops
            // with time at 1008.
            Assert.Equal(TimeSpan.FromMilliseconds(1008), state.ChallengeTimer);
            return state.Status;
        }

        [Fact]
        public void WhenItsTimeIsUpASurvivalIsWonAndAnyOtherChallengeIsOutOfTime()
        {
            // Survival ends as complete when time runs out, while Progression ends out of time.
            Assert.Equal(Status.ObjectiveComplete, RunOutOfTime(Challenge.ChallengeIntent.Survival));
            Assert.Equal(Status.OutOfTime, RunOutOfTime(Challenge.ChallengeIntent.Progression));
        }
    }
}
