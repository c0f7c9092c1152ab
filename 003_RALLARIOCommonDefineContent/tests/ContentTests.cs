using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Xunit;

namespace RALLARIO.Common.Define.Content.Tests
{
    public class Int32RangeTests
    {
        [Fact]
        public void GeneratedValuesCoverTheRangeAndStayInIt()
        {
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
            Assert.Equal("5-8", (range + 3).ToString());
            Assert.Equal("2-5", range.ToString());
        }
    }

    public class AnimatingSpriteContentTests
    {
        // Frames are 10 pixels wide in one row, so SourceRectangle.X is ten times the frame shown.
        static AnimatingSpriteContent Sheet()
        {
            var sprite = new AnimatingSpriteContent { Interval = 100, FrameSize = new Point(10, 10), FrameCount = 4 };
            sprite.Animations.Add(new AnimatingSpriteClip { Name = "Disapurr", StartFrame = 4, FrameCount = 3, IsLooping = false });
            sprite.Animations.Add(new AnimatingSpriteClip { Name = "Spin", StartFrame = 1, FrameCount = 3 });
            return sprite;
        }

        static void Step(AnimatingSpriteContent sprite, int milliseconds)
        {
            sprite.Update(new GameTime(TimeSpan.Zero, TimeSpan.FromMilliseconds(milliseconds)));
        }

        [Fact]
        public void AClipThatDoesNotLoopCompletesOnItsLastFrame()
        {
            var sprite = Sheet();
            sprite.PlayAnimation("Disapurr");
            Step(sprite, 250);
            Assert.False(sprite.IsPlaybackComplete);
            Assert.Equal(60, sprite.SourceRectangle.X);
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
            Step(original, 100);
            var copy = (AnimatingSpriteContent)original.Clone();
            Assert.Equal(20, copy.SourceRectangle.X);

            copy.Animations[1].FrameCount = 1;
            copy.PlayAnimation("Disapurr");
            Step(copy, 300);
            Assert.True(copy.IsPlaybackComplete);

            Assert.False(original.IsPlaybackComplete);
            Assert.Equal(3, original.Animations[1].FrameCount);
            Step(original, 100);
            Assert.Equal(30, original.SourceRectangle.X);
        }
    }

    public class MapTests
    {
        [Fact]
        public async Task IsBlockedBetweenTwoPointsReturnsForLowAndHighGround()
        {
            var map = new Map { MapDimensions = new Point(2, 1), HeightLayer = new[] { 0, 3 } };
            var answer = Task.Run(() => new[] {
                map.IsBlocked(Point.Zero, new Point(0, 0), 2), map.IsBlocked(Point.Zero, new Point(1, 0), 2) });
            Assert.Same(answer, await Task.WhenAny(answer, Task.Delay(TimeSpan.FromSeconds(10))));
            Assert.Equal(new[] { false, true }, await answer);
        }
    }

    public class EntryReaderTests
    {
        static string Reader<T>() { return typeof(T).AssemblyQualifiedName; }

        const string PointReader = "Microsoft.Xna.Framework.Content.PointReader, Microsoft.Xna.Framework, " +
            "Version=4.0.0.0, Culture=neutral, PublicKeyToken=842cf8be1de50553";

        // An uncompressed XNB: header, the readers, no shared resources, then the object read by
        // the first reader.
        static void WriteXnb(string folder, string name, string[] readers, Action<BinaryWriter> writeObject)
        {
            var body = new MemoryStream();
            var writer = new BinaryWriter(body);
            writer.Write7BitEncodedInt(readers.Length);
            foreach (string reader in readers)
            {
                writer.Write(reader);
                writer.Write(0);
            }
            writer.Write7BitEncodedInt(0);
            writer.Write7BitEncodedInt(1);
            writeObject(writer);
            writer.Flush();
            using (var file = new BinaryWriter(File.Create(Path.Combine(folder, name + ".xnb"))))
            {
                file.Write(new byte[] { (byte)'X', (byte)'N', (byte)'B', (byte)'w', 5, 0 });
                file.Write(10 + (int)body.Length);
                file.Write(body.ToArray());
            }
        }

        static void WriteMapFields(BinaryWriter writer, string name, int count, int pointReaderIndex)
        {
            writer.Write(name);
            writer.Write(count);
            writer.Write7BitEncodedInt(pointReaderIndex);
            writer.Write(4);
            writer.Write(7);
            writer.Write((int)Direction.East);
        }

        [Fact]
        public void EntriesLoadFromCompiledContent()
        {
            string folder = Directory.CreateTempSubdirectory().FullName;
            string content = Reader<ContentEntry<Map>.ContentEntryReader>();
            string map = Reader<MapEntry<Map>.MapEntryReader>();
            string world = Reader<WorldEntry<Map>.WorldEntryReader>();
            WriteXnb(folder, "content", new[] { content }, w => { w.Write("Katz"); w.Write(3); });
            WriteXnb(folder, "map", new[] { map, content, PointReader }, w => WriteMapFields(w, "Base", 2, 3));
            WriteXnb(folder, "world", new[] { world, map, content, PointReader }, w =>
            {
                WriteMapFields(w, "Portal", 1, 4);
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
