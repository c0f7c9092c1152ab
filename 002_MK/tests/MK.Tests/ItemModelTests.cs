/*
 * Builds kardz and katz from the shipped content through the game's own item and character
 * classes, then checks their rules: rolled statistics and damage, the start-up period, a
 * projectile's ballistic flight, explosion tile patterns, binary save and load round trips, links
 * kept by id, and modifier lifetimes. Items come from ContentCacheManager by content name, and
 * katz come from a fresh ContentManager. Time is simulated by building GameTime values by hand and
 * calling Update every 16 ms, so no game loop runs. The class joins the "Game" collection for the
 * shared game, and its constructor starts SessionManager for the static managers these classes
 * use.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using RALLARIO.Common.Define.Content;
using Xunit;
using MK.Characters;
using MK.Items;
using MK.Managers;
using MK.Views;
using CALNELIA.Items;
using CALNELIA.Managers;
using StatisticType = RALLARIO.Common.Define.Content.ItemStatistic.ItemStatisticType;

namespace MK.Tests
{
    /// <summary>
    /// The kardz and katz as the game's own classes build them from the shipped data.
    /// </summary>
    [Collection("Game")]
    public class ItemModelTests
    {
        public ItemModelTests(GameFixture fixture)
        {
            // SessionManager is static and shared; starting it only while it has no screen manager
            // keeps each new test instance from starting it again.
            if (SessionManager.ScreenManager == null)
                SessionManager.Start(fixture.Game.ScreenManager);
        }

        private static BaseItem Kard(string name)
        {
            return ContentCacheManager.GetItemContent(name);
        }

        /// <summary>
        /// A katz and its definition, loaded the way the character content names them.
        /// </summary>
        private static GameCharacter Katz(string name)
        {
            // The definition is loaded by the name the opponent content stores and attached before
            // GameCharacter is built; Init runs last, on the complete content.
            ContentManager content = new ContentManager(new GameServiceContainer(), "");
            OpponentContent katz = content.Load<OpponentContent>("Content\\Characters\\" + name);
            katz.Definition = content.Load<CharacterDefinition>("Content\\Characters\\" + katz.CharacterDefinitionContentName);
            GameCharacter character = new GameCharacter(katz);
            character.Init();
            return character;
        }

        private static GameTime At(int milliseconds)
        {
            // Total time is the given milliseconds; elapsed time is always one 16 ms frame.
            return new GameTime(TimeSpan.FromMilliseconds(milliseconds), TimeSpan.FromMilliseconds(16));
        }

        /// <summary>
        /// Updates every 16 ms from one time to the other, as the game loop does.
        /// </summary>
        private static void Run(Action<GameTime> update, int from, int to)
        {
            // Each end counts only when it falls on a step: Run(update, 116, 300) updates at 116,
            // 132 and so on up to 292, twelve calls, and never at 300.
            for (int time = from; time <= to; time += 16)
                update(At(time));
        }

        [Fact]
        public void StatisticsAreRolledFromTheDefinitionAndHitsWearABlockDownUntilItIsGone()
        {
            LaneBlock block = new LaneBlock(Kard("LaneBlock"));
            block.Init();
            ItemStatisticStatus durability = block.GetStatisticStatus(StatisticType.Durability);
            // Durability is rolled between 40 and 60 and starts full.
            Assert.InRange(durability.Value, 40, 60);
            Assert.Equal(durability.Value, durability.CurrentValue);

            // A negative amount wears the block as its positive does, so 5 and -5 together take
            // 10.
            block.Damage(At(0), 5);
            block.Damage(At(0), -5);
            Assert.Equal(durability.Value - 10, durability.CurrentValue);
            Assert.False(block.IsDestroyed);

            // Damage beyond what is left stops at zero and destroys the block.
            block.Damage(At(0), 1000);
            Assert.Equal(0, durability.CurrentValue);
            Assert.True(block.IsDestroyed);
            // CanTerm is still false at 100 ms and true by the update at 292 ms, so the destroyed
            // block lingers a while before it may be removed.
            block.Update(At(100));
            Assert.False(block.CanTerm);
            Run(block.Update, 116, 300);
            Assert.True(block.CanTerm);
        }

        [Fact]
        public void TheStartUpEndsAfterItsTimeOrAtTheFirstHit()
        {
            LaneBlock block = new LaneBlock(Kard("LaneBlock"));
            block.Init();
            Assert.True(block.IsStarting);
            // The start-up counts from the first update: at 10999 ms it is still starting and at
            // 11000 ms it is not, so it lasts 1000 ms from the 10000 ms update.
            block.Update(At(10000));
            block.Update(At(10999));
            Assert.True(block.IsStarting);
            block.Update(At(11000));
            Assert.False(block.IsStarting);

            LaneBlock hit = new LaneBlock(Kard("LaneBlock"));
            hit.Init();
            // Any hit, here a single point at time zero, ends the start-up at once.
            hit.Damage(At(0), 1);
            Assert.False(hit.IsStarting);
        }

        [Fact]
        public void AProjectileFliesItsBallisticPathToTheImpactPointAndHitsTheKatzThere()
        {
            GameCharacter katz = Katz("FlyingKatz");
            katz.SetPosition(new Vector2(120, 100));
            TargetingSolution solution = new TargetingSolution();
            solution.SetInitialPosition(new Vector2(0, 100));
            solution.SetGravity(50);
            // Two seconds of flight: 60 px/s across; up at 50 px/s, brought back by the gravity.
            solution.SetInitialVelocity(new Vector2(60, -50));
            solution.SetMaximumRange(1000);
            solution.SetTarget(katz);

            Projectile ball = new Projectile(Kard("WaterBall"));
            ball.Init();
            ball.Launch(At(0), solution, katz.Position);
            // Screen Y grows downward, so the smallest Y seen is the highest point. Rising at 50
            // px/s against a gravity of 50, the ball climbs 50²/(2·50) = 25 px in one second, from
            // 100 to 75.
            float highest = 100;
            int time = 0;
            // The 5000 ms cap ends the loop if the ball never stops. The flight should end near
            // 2000 ms, 120 px at 60 px/s, within a frame or two of 16 ms.
            while (ball.IsMoving && time < 5000)
            {
                time += 16;
                ball.Update(At(time));
                highest = Math.Min(highest, ball.CurrentPosition.Y);
            }
            Assert.True(ball.HasImpacted);
            Assert.InRange(time, 1990, 2020);
            Assert.InRange(highest, 74f, 76f);
            Assert.True(Vector2.Distance(ball.CurrentPosition, katz.Position) < 2);
            // After impact the hit is recorded, yet the projectile completes only within the next
            // 200 ms.
            Assert.True(ball.HasHitTarget);
            Assert.False(ball.IsComplete);
            Run(ball.Update, time + 16, time + 200);
            Assert.True(ball.IsComplete);

            Projectile wide = new Projectile(Kard("WaterBall"));
            wide.Init();
            // With a maximum range of 50 against a katz 120 px away, the ball completes by 2000 ms
            // without impacting.
            solution.SetMaximumRange(50);
            wide.Launch(At(0), solution, katz.Position);
            Run(wide.Update, 16, 2000);
            Assert.True(wide.IsComplete);
            Assert.False(wide.HasImpacted);
        }

        private static Point[] Points(Explosion explosion)
        {
            // The game tile of each explode point, in the order the explosion holds them.
            return explosion.ExplodePoints.Select(point => point.GameTile).ToArray();
        }

        [Fact]
        public void SurroundHitsTheTilesAroundTheImpactAndCarpetTheLaneOnEitherSide()
        {
            // SURROUND at (5,5) starts with the impact tile and covers the nine tiles of the 3 by
            // 3 block around it.
            Explosion surround = new Explosion(Kard("WaterBall"), new Point(5, 5), Explosion.ExplosionTypeOptions.SURROUND);
            surround.Init();
            Point[] points = Points(surround);
            Assert.Equal(new Point(5, 5), points[0]);
            Assert.Equal(9, points.Distinct().Count());
            Assert.All(points, point => Assert.True(Math.Abs(point.X - 5) <= 1 && Math.Abs(point.Y - 5) <= 1));

            Explosion carpet = new Explosion(Kard("WaterBall"), new Point(5, 5), Explosion.ExplosionTypeOptions.CARPET);
            carpet.Init();
            // CARPET covers the impact tile, then the tiles to its left and right in the same
            // lane, in that order.
            Assert.Equal(new[] { new Point(5, 5), new Point(4, 5), new Point(6, 5) }, Points(carpet));

            Explosion corner = new Explosion(Kard("WaterBall"), Point.Zero, Explosion.ExplosionTypeOptions.SURROUND);
            corner.Init();
            // At (0,0) the count of four matches the 3 by 3 block without its negative
            // coordinates: (0,0), (1,0), (0,1) and (1,1).
            Assert.Equal(4, Points(corner).Length);

            bool exploded = false;
            carpet.Exploded += (sender, args) => exploded = true;
            // Updates up to 500 ms are enough for the carpet to raise Exploded, complete and mark
            // every point exploded.
            Run(carpet.Update, 0, 500);
            Assert.True(exploded);
            Assert.True(carpet.IsComplete);
            Assert.All(carpet.ExplodePoints, point => Assert.True(point.HasExploded));
        }

        private static byte[] Saved(GameItem item)
        {
            // Writes the item's save into memory and returns the bytes, so saves can be compared
            // byte by byte.
            MemoryStream stream = new MemoryStream();
            item.Save(new BinaryWriter(stream));
            return stream.ToArray();
        }

        [Fact]
        public void AnItemSavedAndLoadedBackIsUnchanged()
        {
            // Each item type is paired with content of its kind, and every pair must survive a
            // trip through Save and Load.
            foreach (KeyValuePair<Type, string> kind in new Dictionary<Type, string>
            {
                { typeof(LaneBlock), "LaneBlock" }, { typeof(Wind), "Wind" }, { typeof(SourceTap), "WaterPump" },
                { typeof(Launcher), "Trebuchet" }, { typeof(Reclaimer), "DaBomb" }, { typeof(ClaimItem), "Collar" },
            })
            {
                // The content constructor is found by reflection. A tile, an update and a hit put
                // state into the item before it is saved.
                GameItem item = (GameItem)Activator.CreateInstance(kind.Key, Kard(kind.Value));
                item.Init();
                item.SetGameTile(new Point(3, 4));
                item.Update(At(100));
                item.Damage(At(200), 3);
                byte[] saved = Saved(item);

                // The copy uses the parameterless constructor and gets everything from the bytes;
                // saving it again must give the same bytes.
                GameItem loaded = (GameItem)Activator.CreateInstance(kind.Key);
                loaded.Load(new BinaryReader(new MemoryStream(saved)));
                Assert.Equal(saved, Saved(loaded));
                Assert.Equal(item.Id, loaded.Id);
                Assert.Equal(kind.Value, loaded.ItemContent.Name);
                Assert.Equal(new Point(3, 4), loaded.GameTile);
                Assert.Equal(item.IsStarting, loaded.IsStarting);
            }
        }

        /// <summary>
        /// A portal loaded from what it saved, or else from an item's content, an end point and no
        /// companion.
        /// </summary>
        private static PortalItem LoadedPortal(byte[] saved = null)
        {
            // Without saved bytes, a plain GameItem's save of the Wind content is followed by five
            // zero bytes, which Load reads as the portal's own fields. Resume runs after Load, as
            // for any loaded item.
            saved ??= Saved(new GameItem(Kard("Wind"))).Concat(new byte[5]).ToArray();
            PortalItem portal = new PortalItem();
            portal.Load(new BinaryReader(new MemoryStream(saved)));
            portal.Resume();
            return portal;
        }

        [Fact]
        public void ALinkToAnotherItemByIdIsKeptThroughALoadAndTheNextSave()
        {
            SourceTap tap = new SourceTap(Kard("WaterPump"));
            tap.Init();
            byte[] untapped = Saved(tap);
            // The flag before the tapped source's id is followed by a bool and four ints.
            byte[] tapped = untapped[..^18].Concat(new byte[] { 1 }).Concat(BitConverter.GetBytes(7)).Concat(untapped[^17..]).ToArray();
            // The tapped save is the untapped one with the flag byte 18 from the end replaced by 1
            // and the four bytes of id 7. It is therefore four bytes longer and ends in the same
            // 17 bytes. Once loaded, it saves back unchanged, keeping id 7 even though no source
            // has that id.
            SourceTap loaded = new SourceTap();
            loaded.Load(new BinaryReader(new MemoryStream(tapped)));
            Assert.Equal(tapped, Saved(loaded));
            // Unlinking clears the flag and the id, so the save matches the untapped one again.
            loaded.UnlinkToSources(At(0));
            Assert.Equal(untapped, Saved(loaded));

            // Two portals are loaded from the default bytes. The companion is registered in
            // ActivePortals so that a portal loaded from the first one's save can find it by id.
            // The list is cleared afterwards so no other test sees it.
            PortalItem portal = LoadedPortal(), companion = LoadedPortal();
            portal.SetCompanion(companion);
            TowerManager.ActivePortals.Add(companion);
            PortalItem again = LoadedPortal(Saved(portal));
            TowerManager.ActivePortals.Clear();
            Assert.Same(companion, again.Companion);
            Assert.Equal(Saved(portal), Saved(again));
        }

        [Fact]
        public void ASleepBlockRecordsTheKatzThatActivatesIt()
        {
            GameCharacter katz = Katz("FlyingKatz");
            SleepBlock block = new SleepBlock();
            block.Awake(At(0), katz);
            // Awake records the activating katz's id in Sleepers.
            Assert.Equal(new[] { katz.Id }, block.Sleepers);
        }

        [Fact]
        public void AModifierExpiresOnceItsAgeReachesItsLifetime()
        {
            CharacterStatisticModifierStatus status = new CharacterStatisticModifierStatus();
            ItemStatisticModifierStatus itemStatus = new ItemStatisticModifierStatus();
            // Expiry comes when the age reaches the lifetime: 999 ms of a 1000 ms lifetime has not
            // expired and 1000 ms has, for both kinds of modifier status.
            status.Lifetime = itemStatus.Lifetime = 1000;
            status.SetPendingApplications(2);
            status.Age = itemStatus.Age = TimeSpan.FromMilliseconds(999);
            Assert.False(status.HasExpired || itemStatus.HasExpired);
            status.Apply();
            status.Age = itemStatus.Age = TimeSpan.FromMilliseconds(1000);
            Assert.True(status.HasExpired && itemStatus.HasExpired);
            // Two applications were pending, yet the Apply after expiry does not count, so
            // AppliedCount stays at 1.
            status.Apply();
            Assert.Equal(1, status.AppliedCount);
        }

        [Fact]
        public void ATumblerSavedAsAKardLoadsBackWhole()
        {
            Card card = new CardTumbler();
            MemoryStream stream = new MemoryStream();
            card.Save(new BinaryWriter(stream));
            BinaryReader reader = new BinaryReader(new MemoryStream(stream.ToArray()));
            // Saved through the Card type and loaded as a CardTumbler. The reader ending exactly
            // at the stream's end shows that Load reads every byte Save wrote, no more and no
            // fewer.
            new CardTumbler().Load(reader);
            Assert.Equal(reader.BaseStream.Length, reader.BaseStream.Position);
        }
    }
}
