/*
 * Tests the content types with xUnit: drawing, pinning and shifting of Int32Range; frame stepping
 * and cloning of AnimatingSpriteContent; copying, arithmetic and equality of item and map content;
 * word wrapping of a description drawn on a real graphics device; a blocked-path query on a
 * two-tile map; and loading entries from XNB files written by hand. Each test builds its own
 * objects. The sprite tests share a textureless sheet and a stepping helper. The XNB test writes
 * its files to a temporary folder and removes it afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Xunit;

namespace RALLARIO.Common.Define.Content.Tests
{
    public class Int32RangeTests
    {
        [Fact]
        public void GeneratedValuesCoverTheRangeAndStayInIt()
        {
            // Both ends are included, so GenerateValue calls NextInt64(3, 6). Two hundred draws
            // from a seeded generator are expected to hit 3, 4 and 5 and nothing else, and the
            // fixed seed keeps the run repeatable.
            var range = new Int32Range { Minimum = 3, Maximum = 5 };
            var random = new Random(1);
            var seen = new HashSet<int>();
            for (int i = 0; i < 200; i++)
                seen.Add(range.GenerateValue(random));
            Assert.Equal(new[] { 3, 4, 5 }, seen.OrderBy(v => v));
        }

        [Fact]
        public void APinnedRangeKeepsTheValueGeneratedBeforePinning()
        {
            // The Value setter marks the range as generated, so Pin freezes on this first draw
            // instead of drawing again; later generators are then ignored.
            var range = new Int32Range { Minimum = 1, Maximum = 1000000, IsPinnable = true };
            int first = range.GenerateValue(null);
            range.Pin();
            for (int i = 0; i < 20; i++)
                Assert.Equal(first, range.GenerateValue(new Random(i)));
        }

        [Fact]
        public void AddingShiftsBothEndsIntoANewRange()
        {
            var range = new Int32Range { Minimum = 2, Maximum = 5 };
            // The operator returns a new object, so the original still prints its old ends.
            Assert.Equal("5-8", (range + 3).ToString());
            Assert.Equal("2-5", range.ToString());
        }
    }

    public class AnimatingSpriteContentTests
    {
        // Frames are 10 pixels wide in one row, so SourceRectangle.X is ten times the frame shown.
        static AnimatingSpriteContent Sheet()
        {
            // With no texture, SourceRectangle keeps the 10x10 size, the column count falls back
            // to int.MaxValue and Y stays 0; Draw would draw nothing.
            var sprite = new AnimatingSpriteContent { Interval = 100, FrameSize = new Point(10, 10), FrameCount = 4 };
            // Disapurr covers sheet frames 4 to 6 and stops, while Spin covers frames 1 to 3 and
            // loops by default.
            sprite.Animations.Add(new AnimatingSpriteClip { Name = "Disapurr", StartFrame = 4, FrameCount = 3, IsLooping = false });
            sprite.Animations.Add(new AnimatingSpriteClip { Name = "Spin", StartFrame = 1, FrameCount = 3 });
            return sprite;
        }

        static void Step(AnimatingSpriteContent sprite, int milliseconds)
        {
            // Update reads only the elapsed time; the total time stays zero.
            sprite.Update(new GameTime(TimeSpan.Zero, TimeSpan.FromMilliseconds(milliseconds)));
        }

        [Fact]
        public void AClipThatDoesNotLoopCompletesOnItsLastFrame()
        {
            var sprite = Sheet();
            sprite.PlayAnimation("Disapurr");
            // The 250 ms advance two frames, to sheet frame 6, with 50 ms over; that last frame
            // has not yet been shown for a full Interval, so playback is not complete.
            Step(sprite, 250);
            Assert.False(sprite.IsPlaybackComplete);
            Assert.Equal(60, sprite.SourceRectangle.X);
            // These 50 ms make 100 and complete the clip. Update returns at once after that, so
            // the 500 ms change nothing.
            Step(sprite, 50);
            Step(sprite, 500);
            Assert.True(sprite.IsPlaybackComplete);
            Assert.Equal(60, sprite.SourceRectangle.X);
        }

        [Fact]
        public void ALoopingClipWrapsToItsFirstFrame()
        {
            var sprite = Sheet();
            sprite.PlayAnimation("Spin");
            // The 200 ms move Spin from sheet frame 1 to 3; the next 100 ms wrap clip frame 2 back
            // to 0, giving X 10.
            Step(sprite, 200);
            Assert.Equal(30, sprite.SourceRectangle.X);
            Step(sprite, 100);
            Assert.Equal(10, sprite.SourceRectangle.X);
            Assert.False(sprite.IsPlaybackComplete);
        }

        [Fact]
        public void ACloneAnimatesOnItsOwn()
        {
            var original = Sheet();
            original.PlayAnimation("Spin");
            // The original is now on clip frame 1, which is sheet frame 2. Clone keeps that frame
            // and points the copy at its own Spin, so the copy's X is 20.
            Step(original, 100);
            var copy = (AnimatingSpriteContent)original.Clone();
            Assert.Equal(20, copy.SourceRectangle.X);

            // Had the clip been shared, the original's Spin would have one frame and its next step
            // would wrap to X 10 instead of 30.
            copy.Animations[1].FrameCount = 1;
            copy.PlayAnimation("Disapurr");
            // The 300 ms take Disapurr through clip frames 1 and 2 and then complete it.
            Step(copy, 300);
            Assert.True(copy.IsPlaybackComplete);

            Assert.False(original.IsPlaybackComplete);
            Assert.Equal(3, original.Animations[1].FrameCount);
            Step(original, 100);
            Assert.Equal(30, original.SourceRectangle.X);
        }
    }

    public class CopyAndEqualityTests
    {
        [Fact]
        public void ClonesKeepEveryLoadedField()
        {
            // HasTimeBonus is never set here, yet the copy is expected to report true once
            // TimeBonusRequirement is 60.
            var challenge = new Challenge { Intent = Challenge.ChallengeIntent.Arcade, HasAssists = true,
                FailureMessage = "Lost", MusicCueName = "Theme", ItemsExcluded = "Mix",
                ItemSelectionMethod = Challenge.ItemSelectionMethodOptions.TUMBLER,
                SlotsAvailableForInventory = 4, TimeBonusRequirement = 60 };
            challenge.CharacterCards.Add("Katz");
            challenge.ChallengeCharacterRequirements.Add(new ChallengeRequirement());
            challenge.MonInteractiveContent.Add(new ContentNameCount());
            challenge.BuildableItems.Add(new ContentNameCount());
            challenge.TimeRewardEntries.Add(new ContentNameCount());
            challenge.Tips.Add("Tap twice");
            var copy = (Challenge)challenge.Clone();
            Assert.Equal(new object[] { Challenge.ChallengeIntent.Arcade, true, "Lost", "Theme", "Mix",
                Challenge.ItemSelectionMethodOptions.TUMBLER, 4, true },
                new object[] { copy.Intent, copy.HasAssists, copy.FailureMessage, copy.MusicCueName, copy.ItemsExcluded,
                copy.ItemSelectionMethod, copy.SlotsAvailableForInventory, copy.HasTimeBonus });
            // One entry per list shows that the copy carries every list's contents.
            Assert.Equal(new[] { 1, 1, 1, 1, 1, 1 }, new[] { copy.CharacterCards.Count, copy.ChallengeCharacterRequirements.Count,
                copy.MonInteractiveContent.Count, copy.BuildableItems.Count, copy.TimeRewardEntries.Count, copy.Tips.Count });

            var attribute = new ItemAttribute(ItemAttribute.ItemAttributeType.Stackable, 2) { Data = "Tower" };
            Assert.Equal("Tower", ((ItemAttribute)attribute.Clone()).Data);
        }

        [Fact]
        public void AddingAStatisticToAModifierKeepsItsTargetAndTrigger()
        {
            var statistic = new ItemStatistic(ItemStatistic.ItemStatisticType.Energy, 3);
            var modifier = new ItemModifier { StatisticType = ItemStatistic.ItemStatisticType.Durability,
                Trigger = ItemModifier.ItemModifierTrigger.Use, ModifyRange = new Int32Range { Minimum = 2, Maximum = 5 } };
            // Range 2-5 is shifted by the statistic's 3 to 5-8, but the sum keeps the modifier's
            // type and trigger, not the statistic's.
            var sum = modifier + statistic;
            Assert.Equal("Durability:5-8", sum.ToString());
            Assert.Equal(ItemModifier.ItemModifierTrigger.Use, sum.Trigger);

            var statisticModifier = new ItemStatisticModifier { StatisticType = ItemStatistic.ItemStatisticType.Speed,
                Trigger = ItemModifier.ItemModifierTrigger.Impact, ModifyRange = new Int32Range { Minimum = 1, Maximum = 1 },
                Frequency = new Int32Range { Minimum = 7, Maximum = 9 } };
            // A new modifier must already hold a Duration for this line to run; with Minimum left
            // at 0, it prints as 0-4.
            statisticModifier.Duration.Maximum = 4;
            // Range 1-1 shifted by 3 gives 4-4, while Frequency and Duration come through
            // unchanged.
            var statisticSum = statisticModifier + statistic;
            Assert.Equal("Speed:4-4", statisticSum.ToString());
            Assert.Equal(ItemModifier.ItemModifierTrigger.Impact, statisticSum.Trigger);
            Assert.Equal("7-9 0-4", statisticSum.Frequency + " " + statisticSum.Duration);
        }

        [Fact]
        public void EqualMapContentIsOneKeyAndEveryDefenseTypeIsItsOwn()
        {
            var first = new MapContent { Name = "One", ContentName = "Katz", MapPosition = new Point(2, 3), Direction = Direction.East };
            var second = new MapContent { Name = "Two", ContentName = "Katz", MapPosition = new Point(2, 3), Direction = Direction.East };
            // The two differ only in Name, so equality and hashing must ignore Name for the set to
            // hold one item.
            Assert.Single(new HashSet<MapContent> { first, second });

            var defenseTypes = Enum.GetValues<KardzHelp.DefenseTypeOptions>();
            // Distinct compares the underlying values, so this passes only if no two members share
            // a number.
            Assert.Equal(defenseTypes.Length, defenseTypes.Distinct().Count());
        }
    }

    public class BaseItemTests
    {
        [Fact]
        public void ADescriptionBreaksIntoAsManyLinesAsItNeeds()
        {
            using (var game = new Game())
            {
                var manager = new GraphicsDeviceManager(game);
                ((IGraphicsDeviceManager)manager).CreateDevice();
                GraphicsDevice device = game.GraphicsDevice;
                var pixel = new Texture2D(device, 1, 1);
                pixel.SetData(new[] { Color.White });
                // Every glyph, the space too, is one white pixel wide, and lines are 2 pixels apart:
                // a row's white pixels count the characters of a line.
                var glyphs = new List<Rectangle> { new Rectangle(0, 0, 1, 1), new Rectangle(0, 0, 1, 1), new Rectangle(0, 0, 1, 1) };
                // All three characters use the same 1x1 white source. Kerning (0, 1, 0) gives no
                // bearings and a width of 1, with line spacing 2 and character spacing 0.
                var font = new SpriteFont(pixel, glyphs, glyphs, new List<char> { ' ', 'a', 'b' }, 2, 0,
                    new List<Vector3> { Vector3.UnitY, Vector3.UnitY, Vector3.UnitY }, null);
                var target = new RenderTarget2D(device, 32, 8);
                device.SetRenderTarget(target);
                device.Clear(Color.Transparent);
                var batch = new SpriteBatch(device);
                batch.Begin();
                // The expected counts mean the 19 characters wrap at spaces into lines of 7, 7 and
                // 3. The two spaces at the breaks are not drawn, and row 6 stays empty.
                new BaseItem { Description = "aaa bbb aaa bbb aaa" }.DrawDescription(batch, font, Color.White, Vector2.Zero, 8, 4);
                batch.End();
                device.SetRenderTarget(null);
                var pixels = new Color[32 * 8];
                target.GetData(pixels);
                // Skip and Take select row y; pixels with alpha above zero are the ones drawn over
                // the transparent clear.
                Assert.Equal(new[] { 7, 7, 3, 0 }, new[] { 0, 2, 4, 6 }.Select(y => pixels.Skip(y * 32).Take(32).Count(p => p.A > 0)));
            }
        }
    }

    public class MapTests
    {
        [Fact]
        public async Task IsBlockedBetweenTwoPointsReturnsForLowAndHighGround()
        {
            var map = new Map { MapDimensions = new Point(2, 1), HeightLayer = new[] { 0, 3 } };
            // Running on a worker thread means a call that never returns fails the test after 10
            // seconds instead of hanging the run.
            var answer = Task.Run(() => new[] {
                map.IsBlocked(Point.Zero, new Point(0, 0), 2), map.IsBlocked(Point.Zero, new Point(1, 0), 2) });
            Assert.Same(answer, await Task.WhenAny(answer, Task.Delay(TimeSpan.FromSeconds(10))));
            Assert.Equal(new[] { false, true }, await answer);
        }
    }

    public class EntryReaderTests
    {
        /// <summary>
        /// An XNB file names its readers by assembly-qualified type name, and ContentManager
        /// resolves each name to a reader.
        /// </summary>
        static string Reader<T>() { return typeof(T).AssemblyQualifiedName; }

        const string PointReader = "Microsoft.Xna.Framework.Content.PointReader, Microsoft.Xna.Framework, " +
            "Version=4.0.0.0, Culture=neutral, PublicKeyToken=842cf8be1de50553";

        // An uncompressed XNB: header, the readers, no shared resources, then the object read by
        // the first reader.
        static void WriteXnb(string folder, string name, string[] readers, Action<BinaryWriter> writeObject)
        {
            var body = new MemoryStream();
            var writer = new BinaryWriter(body);
            // Each reader entry is its name followed by a 32-bit version, here 0.
            writer.Write7BitEncodedInt(readers.Length);
            foreach (string reader in readers)
            {
                writer.Write(reader);
                writer.Write(0);
            }
            // No shared resources follow. Type id 1 picks the first reader for the primary object,
            // because ids are 1-based and 0 means null.
            writer.Write7BitEncodedInt(0);
            writer.Write7BitEncodedInt(1);
            writeObject(writer);
            writer.Flush();
            using (var file = new BinaryWriter(File.Create(Path.Combine(folder, name + ".xnb"))))
            {
                // The XNB magic is followed by the platform byte 'w', format version 5 and flags
                // 0, which leave the body uncompressed.
                file.Write(new byte[] { (byte)'X', (byte)'N', (byte)'B', (byte)'w', 5, 0 });
                // The size counts the whole file: 10 header bytes (3 magic, platform, version,
                // flags and this 4-byte int) plus the body.
                file.Write(10 + (int)body.Length);
                file.Write(body.ToArray());
            }
        }

        static void WriteMapFields(BinaryWriter writer, string name, int count, int pointReaderIndex)
        {
            writer.Write(name);
            writer.Write(count);
            // A 1-based type id comes before the Point, giving PointReader's place in the reader
            // list: 3 in the map file and 4 in the world file.
            writer.Write7BitEncodedInt(pointReaderIndex);
            // X is 4 and Y is 7, followed by Direction as a 32-bit int.
            writer.Write(4);
            writer.Write(7);
            writer.Write((int)Direction.East);
        }

        [Fact]
        public void EntriesLoadFromCompiledContent()
        {
            // A fresh folder is used for each run and deleted in the finally block, even when an
            // assertion fails.
            string folder = Directory.CreateTempSubdirectory().FullName;
            string content = Reader<ContentEntry<Map>.ContentEntryReader>();
            string map = Reader<MapEntry<Map>.MapEntryReader>();
            string world = Reader<WorldEntry<Map>.WorldEntryReader>();
            WriteXnb(folder, "content", new[] { content }, w => { w.Write("Katz"); w.Write(3); });
            WriteXnb(folder, "map", new[] { map, content, PointReader }, w => WriteMapFields(w, "Base", 2, 3));
            WriteXnb(folder, "world", new[] { world, map, content, PointReader }, w =>
            {
                WriteMapFields(w, "Portal", 1, 4);
                // This string follows the shared map fields and becomes MapContentName.
                w.Write("Level2");
            });
            try
            {
                var manager = new ContentManager(new GameServiceContainer(), folder);

                var entry = manager.Load<ContentEntry<Map>>("content");
                Assert.Equal("Katz", entry.ContentName);
                Assert.Equal(3, entry.Count);

                var mapEntry = manager.Load<MapEntry<Map>>("map");
                Assert.Equal("Base", mapEntry.ContentName);
                Assert.Equal(2, mapEntry.Count);
                Assert.Equal(new Point(4, 7), mapEntry.MapPosition);
                Assert.Equal(Direction.East, mapEntry.Direction);

                var worldEntry = manager.Load<WorldEntry<Map>>("world");
                Assert.Equal("Portal", worldEntry.ContentName);
                Assert.Equal(new Point(4, 7), worldEntry.MapPosition);
                Assert.Equal(Direction.East, worldEntry.Direction);
                Assert.Equal("Level2", worldEntry.MapContentName);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }
    }
}
