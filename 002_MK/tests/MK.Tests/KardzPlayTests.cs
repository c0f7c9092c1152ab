/*
 * Plays the shipped stage as a player would and checks the kardz rules. These cover choosing up to
 * eight kardz on the tower select screen, that screen's main menu button, and dropping kardz from
 * the HUD at their energy cost. They also cover katz biting towers and leaving claims, a won
 * challenge awarding a kard to the saved profile, where towers may stand, and how water turns into
 * energy. xUnit makes a new instance per test, so the constructor starts a fresh session for the
 * profile Kim with its own temporary save folder, and Dispose ends it and deletes the folder. The
 * screen tests drive the top screen with Press and run full frames with RunUntil. The tower tests,
 * from Start on, skip the screens and call TowerManager.Update directly through the static Run
 * helper.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Input;
using RALLARIO.Common.Define.Content;
using Xunit;
using MK.Characters;
using MK.Items;
using MK.Managers;
using MK.Storage;
using MK.Views;
using CALNELIA.Characters;
using CALNELIA.Items;
using CALNELIA.Managers;
using CALNELIA.Storage;
using CALNELIA.Views;

namespace MK.Tests
{
    /// <summary>
    /// The kardz of the shipped stage: chosen on the tower select screen, dropped from the HUD's
    /// slots, fighting the katz, and awarded; then the rules under them.
    /// </summary>
    [Collection("Play")]
    public class KardzPlayTests : IDisposable
    {
        private readonly GameFixture fixture;
        /// <summary>
        /// A new GUID per instance, so every test saves to its own folder under the system temp
        /// path.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "mk-kardz-" + Guid.NewGuid().ToString("N"));

        public KardzPlayTests(GameFixture fixture)
        {
            this.fixture = fixture;
            fixture.PlayAs("Kim", folder);
            // The tutorials' assists hold the HUD and the katz; these tests play without them.
            GameOptionsManager.Options.SetAssistsOn(false);
        }

        public void Dispose()
        {
            // xUnit calls Dispose after each test whether it passed or not, so the session always
            // ends and the folder is always removed.
            fixture.EndPlay(folder);
        }

        private ScreenManager Screens
        {
            get { return fixture.Game.ScreenManager; }
        }

        private void RunUntil(Func<bool> done, int milliseconds)
        {
            // Checks the condition before each 16 ms frame and gives up quietly after the given
            // milliseconds, leaving the assertions that follow to report a timeout.
            for (int time = 0; time < milliseconds && !done(); time += 16)
                fixture.Frame();
        }

        private void Press(Keys key)
        {
            // Input goes only to the topmost screen, the last one listed; an up frame first makes
            // the key a fresh press.
            GameScreen top = Screens.GetScreens().Last();
            top.HandleInput(fixture.Press());
            top.HandleInput(fixture.Press(key));
        }

        private static BaseItem Kard(string name)
        {
            return ContentCacheManager.GetItemContent(name);
        }

        /// <summary>
        /// Moves the HUD's cursor with the arrow keys, as a player does.
        /// </summary>
        private void MoveTo(Point tile)
        {
            // Steps along X first, then along Y: from (0,0) to (2,1) it presses Right, Right,
            // Down. The loop has no cap, so the tile must be one the cursor can reach.
            while (HudManager.SelectedGameTilePoint != tile)
            {
                Point at = HudManager.SelectedGameTilePoint;
                Press(at.X < tile.X ? Keys.Right : at.X > tile.X ? Keys.Left : at.Y < tile.Y ? Keys.Down : Keys.Up);
            }
        }

        /// <summary>
        /// Selects the slot of that kard with E (the next tower action) and drops it on the tile.
        /// </summary>
        private void Drop(string kard, Point tile)
        {
            // E moves to the next slot, at most eight presses, until the selected card is this
            // kard and can be chosen. If none matches, the cursor still moves and Enter is still
            // pressed.
            for (int i = 0; i < 8 && !(TowerManager.SelectedTowerCard.Text == kard && TowerManager.SelectedTowerCard.CanChoose); i++)
                Press(Keys.E);
            MoveTo(tile);
            Press(Keys.Enter);
        }

        private static ChallengeState Current
        {
            // Read through SessionManager each time rather than kept in a field.
            get { return SessionManager.CurrentSession.CurrentChallenge; }
        }

        [Fact]
        public void KardzAreChosenUpToEightAskingWhenNoTapIsAmongThemAndTheChallengePlaysWithThem()
        {
            // Enter on the challenges screen opens the tower select screen, which offers exactly
            // the four kardz listed.
            Screens.AddScreen(new ChallengesScreen());
            Press(Keys.Enter);
            TowerSelectScreen select = Assert.Single(Screens.GetScreens().OfType<TowerSelectScreen>());
            Assert.Equal(new[] { "WaterPump", "Tank", "WaterPistol", "LaneBlock" }, select.AvailableCards.Select(card => card.Text));

            Press(Keys.Right);
            // Right then X chooses one kard that is not a tap. Enter with no tap among the chosen
            // raises a popup instead of starting, and Escape closes it, leaving the single choice.
            Press(Keys.X);
            Press(Keys.Enter);
            MessagePopup ask = Assert.IsType<MessagePopup>(Screens.GetScreens().Last());
            Press(Keys.Escape);
            RunUntil(() => !Screens.GetScreens().Contains(ask), 1000);
            Assert.Single(select.ChosenCards);

            // The counts asserted below are two pumps, two tanks, four pistols and no block. That
            // makes eight in all, and the X presses past eight add nothing.
            foreach (Keys key in new[] { Keys.X, Keys.Left, Keys.X, Keys.X, Keys.X, Keys.Right, Keys.Right })
                Press(key);
            for (int i = 0; i < 5; i++)
                Press(Keys.X);
            Assert.Equal(8, select.ChosenCards.Count);
            Assert.Equal(new[] { 2, 2, 4, 0 }, TowerManager.AvailableCards.Select(card => card.TimesSelected));
            // At eight, Q, X, Right and X keep the count at eight; the final list shows one Tank
            // traded for the LaneBlock.
            Press(Keys.Q);
            Press(Keys.X);
            Press(Keys.Right);
            Press(Keys.X);
            Assert.Equal(8, select.ChosenCards.Count);

            Press(Keys.Enter);
            // Enter starts the challenge. Up to three seconds of frames are allowed for the game
            // play screen to appear, after which TowerManager.ChosenCards holds the eight kardz in
            // the order asserted.
            RunUntil(() => Screens["GameplayScreen"] != null, 3000);
            Assert.Equal(new[] { "Tank", "WaterPump", "WaterPump", "WaterPistol", "WaterPistol", "WaterPistol", "WaterPistol", "LaneBlock" },
                TowerManager.ChosenCards.Select(card => card.Text));
        }

        [Fact]
        public void TheChoosersMainMenuButtonWarnsOverTheMainMenuOnlyWithoutASave()
        {
            foreach (bool isNoSaveSelected in new[] { true, false })
            {
                // Both cases run in one test on fresh screens, and the flag is set before the
                // select screen opens.
                StorageManager.IsNoSaveSelected = isNoSaveSelected;
                fixture.ShowAlone(new ChallengesScreen());
                Press(Keys.Enter);
                TowerSelectScreen select = Assert.Single(Screens.GetScreens().OfType<TowerSelectScreen>());
                // A click at (990, 590) on the select screen; within a second of frames the select
                // screen leaves.
                fixture.Click(select, new Point(990, 590));
                RunUntil(() => !Screens.GetScreens().Contains(select), 1000);

                MainMenuScreen menu = Assert.Single(Screens.GetScreens().OfType<MainMenuScreen>());
                // Without a save, a warning popup sits over the main menu, and Enter dismisses it
                // and leaves the menu active. With a save, the menu is on top at once.
                if (isNoSaveSelected)
                {
                    MessagePopup warning = Assert.IsType<MessagePopup>(Screens.GetScreens().Last());
                    Press(Keys.Enter);
                    RunUntil(() => !Screens.GetScreens().Contains(warning), 1000);
                    Assert.True(menu.IsActive);
                }
                Assert.Same(menu, Screens.GetScreens().Last());
            }
        }

        /// <summary>
        /// The challenge on the game play screen with these kardz in its slots, as the tower select
        /// screen hands them over.
        /// </summary>
        private void Play(int challengeIndex, params string[] kardz)
        {
            // Picks the challenge, fills TowerManager.ChosenCards as the select screen would, and
            // adds the game play screen; one frame lets it start.
            SessionManager.CurrentSession.SelectChallenge(0, challengeIndex);
            foreach (string kard in kardz)
                TowerManager.ChosenCards.Add(TowerManager.CreateCard(Kard(kard)));
            Screens.AddScreen(new GameplayScreen());
            fixture.Frame();
        }

        [Fact]
        public void KardzDroppedCostTheirEnergyAPistolSoaksAKatzUntilItDisapurrsItsCollarPaysAndDaBombReclaims()
        {
            Play(0, "WaterPump", "Tank", "WaterPistol");
            Point puddle = new Point(3, 2);
            Drop("WaterPump", puddle);
            // After the pump the energy is 80 and the HUD text matches, and the pump's card begins
            // its cooldown; the tank then takes 20 more, leaving 60.
            Assert.Equal(80, TowerManager.AvailableEnergy);
            Assert.Equal("80", SessionManager.GetGameEnergyText());
            Assert.IsType<SourceTap>(TowerManager.GetTowerAt(puddle));
            Assert.True(TowerManager.ChosenCards[0].CoolDownCounter.IsCounting);
            Drop("Tank", new Point(2, 2));
            Assert.Equal(60, TowerManager.AvailableEnergy);

            RunUntil(() => CharacterManager.Characters.Count > 0, 5000);
            // The first katz to arrive; its lane is the Y of the tile under its position.
            GameCharacter katz = CharacterManager.Characters[0];
            int lane = TileManager.GetGameTile(katz.Position).Y;
            int energy = TowerManager.AvailableEnergy;
            // The pistol goes into the katz's lane. In lane 2, column 3 holds the pump, so the
            // pistol goes to column 4 instead.
            Drop("WaterPistol", new Point(lane == 2 ? 4 : 3, lane));
            Assert.IsType<Shooter>(TowerManager.GetTowerAt(HudManager.SelectedGameTilePoint));
            Assert.Equal(energy - 20, TowerManager.AvailableEnergy);

            int points = Current.GamePoints;
            // Up to 40 s of frames while the pistol soaks the katz. Once the katz leaves the
            // character list it is destroyed, and the challenge has gained at least 10 points.
            RunUntil(() => !CharacterManager.Characters.Contains(katz), 40000);
            Assert.True(katz.IsDestroyed);
            Assert.True(Current.GamePoints >= points + 10);

            // The collar lies on the tile under the katz's position moved 32 px right and 32 px
            // down; Enter there collects it, and the challenge's coin then equals the collar's
            // value.
            Point tile = TileManager.GetGameTile(katz.Position + new Vector2(32, 32));
            ClaimItem collar = CharacterManager.ActiveClaims.Single(claim => claim.GameTile == tile);
            int worth = collar.GetStatisticStatus(ItemStatistic.ItemStatisticType.Value).CurrentValue;
            MoveTo(tile);
            Press(Keys.Enter);
            Assert.DoesNotContain(collar, CharacterManager.ActiveClaims);
            Assert.Equal(worth, Current.GameCoin);

            // B, then Enter on the pump's tile, reclaims the pump. Within a second the tile is
            // empty, ReclaimedAmount reads 20, and a pump may be built there again.
            Press(Keys.B);
            MoveTo(puddle);
            Press(Keys.Enter);
            RunUntil(() => TowerManager.GetTowerAt(puddle) == null, 1000);
            Assert.Null(TowerManager.GetTowerAt(puddle));
            Assert.Equal(20, TowerManager.ReclaimedAmount);
            Assert.True(TowerManager.CanConstructOn(new SourceTap(Kard("WaterPump")), puddle));
        }

        [Fact]
        public void AKatzStandsAtATowerInItsLaneBitingItUntilItIsGoneThenWalksOn()
        {
            Play(0);
            RunUntil(() => CharacterManager.Characters.Count > 0, 5000);
            GameCharacter katz = CharacterManager.Characters[0];
            int lane = TileManager.GetGameTile(katz.Position).Y;
            // The block is built straight through TowerManager on column 14 of the katz's lane,
            // with no kard in the slots. It is then damaged down to 4 durability so the katz's
            // bites finish it quickly.
            HudManager.SetSelectedGameTilePoint(new Point(14, lane));
            TowerManager.Construct(SessionManager.CurrentTime, Kard("LaneBlock"));
            GameItem block = TowerManager.GetTowerAt(new Point(14, lane));
            ItemStatisticStatus durability = block.GetStatisticStatus(ItemStatistic.ItemStatisticType.Durability);
            block.Damage(SessionManager.CurrentTime, durability.CurrentValue - 4);

            // Once bitten below 4, the katz stands exactly at the position of tile 15, beside the
            // block on the side it came from.
            RunUntil(() => durability.CurrentValue < 4, 15000);
            Vector2 standing = TileManager.GetPosition(new Point(15, lane));
            Assert.Equal(standing, katz.Position);
            // After the block is gone, one more second of frames shows the katz walking on to a
            // smaller X.
            RunUntil(() => TowerManager.GetTowerAt(new Point(14, lane)) == null, 3000);
            RunUntil(() => false, 1000);
            Assert.True(katz.Position.X < standing.X);
        }

        [Fact]
        public void AWonChallengeShowsTheKardzItAwardsOneByOneAndTheProfileKeepsThem()
        {
            Play(1);
            // Up to 120 s of frames until the HUD reports completion; every live katz takes -100
            // damage each frame so that the challenge ends in a win.
            for (int time = 0; time < 120000 && !HudManager.IsCompleting; time += 16)
            {
                GameTime gameTime = fixture.Frame();
                foreach (GameCharacter katz in CharacterManager.Characters.Where(katz => !katz.IsDestroyed))
                    katz.Damage(gameTime, -100);
            }
            Assert.True(HudManager.HasWon);
            // The win message is waited out, then Enter opens the cards screen with a detail popup
            // on top, and no profile file exists yet.
            RunUntil(() => !HudManager.IsWaitingOnMessage, 10000);
            fixture.Frame();
            Press(Keys.Enter);
            RunUntil(() => Screens.GetScreens().Last() is CardDetailPopup, 1000);
            Assert.Single(Screens.GetScreens().OfType<CardsScreen>());
            Assert.Empty(Directory.GetFiles(folder, "Profile*"));

            // Enter on the popup saves the profile within a second; the single saved profile is
            // Kim's and holds the awarded WindMill.
            Press(Keys.Enter);
            RunUntil(() => Directory.GetFiles(folder, "Profile*").Length > 0, 1000);
            ProfileState saved = StorageManager.GetSavedProfiles().Single();
            Assert.Equal("Kim", saved.ProfileName);
            Assert.Equal(new[] { "WindMill" }, saved.Player.InventoryContentNames);

            RunUntil(() => !(Screens.GetScreens().Last() is CardDetailPopup), 1000);
            // Once the popup closes, Enter on the cards screen returns to the challenges screen.
            Press(Keys.Enter);
            RunUntil(() => Screens["ChallengesScreen"] != null, 1000);
            Assert.NotNull(Screens["ChallengesScreen"]);
        }

        /// <summary>
        /// The challenge loaded and started with no kardz in its slots; the tests build with the
        /// tower manager on the tile they name, and run the towers alone.
        /// </summary>
        private static GameTime Start(int challengeIndex)
        {
            // Loads and starts the challenge with no screen. The tower updates at 0 and 16 ms
            // return the 16 ms time the tests build with.
            SessionManager.CurrentSession.SelectChallenge(0, challengeIndex);
            SessionManager.LoadChallenge();
            SessionManager.StartChallenge();
            return Run(null, 0, 16);
        }

        private static void Build(GameTime gameTime, string kard, Point tile)
        {
            // The tower manager builds on the HUD's selected tile, so the tile is selected first.
            HudManager.SetSelectedGameTilePoint(tile);
            TowerManager.Construct(gameTime, Kard(kard));
        }

        private static GameTime Run(Action<GameTime> more, int from, int to)
        {
            GameTime gameTime = null;
            // Includes both ends in 16 ms steps, and TowerManager updates before the optional
            // callback at each step. If from is past to, nothing runs and null is returned.
            for (int time = from; time <= to; time += 16)
            {
                gameTime = new GameTime(TimeSpan.FromMilliseconds(time), TimeSpan.FromMilliseconds(16));
                TowerManager.Update(gameTime);
                if (more != null)
                    more(gameTime);
            }
            return gameTime;
        }

        [Fact]
        public void TapsGoOnlyOnAnUntappedSourceAndEverythingElseOnAnOpenTileOffTheHomeBase()
        {
            GameTime gameTime = Start(0);
            SourceTap pump = new SourceTap(Kard("WaterPump"));
            SourceContainer tank = new SourceContainer(Kard("Tank"));
            Point puddle = new Point(3, 2), open = new Point(5, 5);

            // A pump needs an untapped source and a tank an open tile. The pump is refused on
            // (5,5), and the tank is refused on the puddle at (3,2) and on (10,3), (4,0) and
            // (0,3).
            Assert.False(TowerManager.CanConstructOn(pump, open));
            Assert.False(TowerManager.CanConstructOn(tank, puddle));
            Assert.False(TowerManager.CanConstructOn(tank, new Point(10, 3)));
            Assert.False(TowerManager.CanConstructOn(tank, new Point(4, 0)));
            Assert.False(TowerManager.CanConstructOn(tank, new Point(0, 3)));
            Assert.True(TowerManager.CanConstructOn(pump, puddle));
            Assert.True(TowerManager.CanConstructOn(tank, open));

            // Building again on an occupied tile adds nothing and costs nothing: two towers stand
            // and 60 energy is left, as after one pump and one tank in the drop test.
            Build(gameTime, "WaterPump", puddle);
            Build(gameTime, "Tank", open);
            Build(gameTime, "WaterPump", puddle);
            Build(gameTime, "Tank", open);
            Assert.Equal(2, TowerManager.ActiveTowers.Count);
            Assert.Equal(60, TowerManager.AvailableEnergy);

            // Two pistols at 20 each leave 20, and the Trebuchet is refused with that much left,
            // so no tower stands on (8,5).
            Build(gameTime, "WaterPistol", new Point(6, 5));
            Build(gameTime, "WaterPistol", new Point(7, 5));
            Build(gameTime, "Trebuchet", new Point(8, 5));
            Assert.Equal(20, TowerManager.AvailableEnergy);
            Assert.Null(TowerManager.GetTowerAt(new Point(8, 5)));
        }

        private static GameCharacter Katz(Point tile)
        {
            ContentManager content = new ContentManager(new GameServiceContainer(), "");
            OpponentContent katz = content.Load<OpponentContent>("Content\\Characters\\WalkingKatz");
            katz.Definition = content.Load<CharacterDefinition>("Content\\Characters\\" + katz.CharacterDefinitionContentName);
            GameCharacter character = new GameCharacter(katz);
            character.Init();
            character.SetPosition(TileManager.GetPosition(tile));
            CharacterManager.Characters.Add(character);
            return character;
        }

        [Fact]
        public void APumpFillsTheTanksToTheirCapacityEachDropMakingEnergyAndAPistolShootsOnlyWithWater()
        {
            GameTime gameTime = Start(0);
            Build(gameTime, "WaterPump", new Point(3, 2));
            Build(gameTime, "WaterPistol", new Point(4, 4));
            // The katz is put by hand in row 4, three tiles right of the pistol, instead of
            // walking in.
            GameCharacter katz = Katz(new Point(7, 4));
            // Without a tank no water is stored, so for 5 s the pistol never fires and the katz
            // keeps all its durability; energy stays at 60 after the pump and the pistol.
            Run(null, 16, 5000);
            Assert.Equal(0, TowerManager.AvailableWater);
            Assert.Equal(60, TowerManager.AvailableEnergy);
            CharacterStatisticStatus durability = katz.GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Durability);
            Assert.Equal(durability.Value, durability.RemainingValue);

            // The tank sets the capacity to 100. The 103 to 105 units pumped exceed the 100 stored
            // because the pistol spent some on the katz, and each unit pumped adds one energy over
            // the 40 left after the tank.
            Build(gameTime, "Tank", new Point(2, 2));
            // The puddle's level is read after the tank goes down and before the long run, so the
            // difference is what was pumped from then on.
            TowerSource puddle = TowerManager.ActiveTowerSources.Single(source => source.GameTile == new Point(3, 2));
            int puddleWater = puddle.EnergyLevel;
            Run(null, 5016, 40000);
            Assert.True(katz.IsDestroyed);
            Assert.Equal(100, TowerManager.MaxTankCapacity);
            Assert.Equal(100, TowerManager.AvailableWater);
            int pumped = puddleWater - puddle.EnergyLevel;
            Assert.InRange(pumped, 103, 105);
            Assert.Equal(40 + pumped, TowerManager.AvailableEnergy);
            // With the tank full, five more seconds leave the energy unchanged.
            Run(null, 40016, 45000);
            Assert.Equal(40 + pumped, TowerManager.AvailableEnergy);
        }

        /// <summary>
        /// Enter on the HUD, as the game play screen hands it the input.
        /// </summary>
        private void UseItem()
        {
            // Goes straight to the HUD, an up frame then Enter, as the game play screen would pass
            // input on.
            HudManager.HandleInput(fixture.Press());
            HudManager.HandleInput(fixture.Press(Keys.Enter));
        }

        [Fact]
        public void AWindMillPumpsOnlyWhileTheWindCapturedAndDroppedOnItLasts()
        {
            GameTime gameTime = Start(0);
            Point puddle = new Point(3, 2);
            // Built on the puddle, the wind mill is a SourceTap that needs wind; even with a tank
            // in place it pumps nothing for 4.5 s.
            Build(gameTime, "WindMill", puddle);
            Build(gameTime, "Tank", new Point(2, 2));
            SourceTap mill = Assert.IsType<SourceTap>(TowerManager.GetTowerAt(puddle));
            Assert.True(mill.NeedsWind);
            gameTime = Run(null, 16, 4500);
            Assert.Equal(0, TowerManager.AvailableWater);

            // A wind blows in from the far end of a lane; the cursor on its tile captures it.
            Wind wind = Assert.Single(TowerManager.ActiveWind);
            Vector2 blown = wind.Position;
            gameTime = Run(null, 4516, 5000);
            // The wind moves to a smaller X as it blows along the lane.
            Assert.True(wind.Position.X < blown.X);
            HudManager.SetSelectedGameTilePoint(wind.GameTile);
            UseItem();
            Assert.Same(wind, TowerManager.CapturedWind);
            Assert.Empty(TowerManager.ActiveWind);

            // Dropped anywhere but on a wind mill it stays captured; on the mill it turns it.
            HudManager.SetSelectedGameTilePoint(new Point(5, 5));
            UseItem();
            Assert.Same(wind, TowerManager.CapturedWind);
            HudManager.SetSelectedGameTilePoint(puddle);
            UseItem();
            Assert.Null(TowerManager.CapturedWind);
            Assert.True(wind.IsDropped);
            int lasts = wind.GetStatisticStatus(ItemStatistic.ItemStatisticType.Durability).CurrentValue;
            // The wind lasts its durability in seconds and pumps 3 water per second. With a
            // durability of 5, the run covers 7 s and expects 15 water, and the two extra seconds
            // show that pumping stops with the wind.
            Run(null, 5016, 5016 + 1000 * (lasts + 2));
            Assert.Equal(3 * lasts, TowerManager.AvailableWater);
            Assert.DoesNotContain(wind, TowerManager.ActiveWind);
        }
    }
}
