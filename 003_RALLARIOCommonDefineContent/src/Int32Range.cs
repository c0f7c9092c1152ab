using System;
using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// A range of whole numbers from Minimum to Maximum, both included. Content gives the two ends
    /// and, optionally, IsPinnable; IsPinned and Value are run-time state.
    /// </summary>
    public class Int32Range
    {
        private int minimum;
        private int maximum;
        private bool isPinnable;
        private bool isPinned;
        private int value;
        private bool isGenerated;

        public Int32Range()
        {
        }

        public int Minimum
        {
            get { return minimum; }
            set { minimum = value; }
        }

        public int Maximum
        {
            get { return maximum; }
            set { maximum = value; }
        }

        /// <summary>
        /// Whether Pin may freeze this range on one value. Defaults to false.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public bool IsPinnable
        {
            get { return isPinnable; }
            set { isPinnable = value; }
        }

        /// <summary>
        /// Settable only so that saved state can be restored.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public bool IsPinned
        {
            get { return isPinned; }
            set { isPinned = value; }
        }

        /// <summary>
        /// The value last generated, and the one returned while the range is pinned.
        /// </summary>
        [XmlIgnore]
        [ContentSerializerIgnore]
        public int Value
        {
            get { return value; }
            set { this.value = value; isGenerated = true; }
        }

        public int GenerateValue()
        {
            return GenerateValue(null);
        }

        /// <summary>
        /// A pinned range returns its Value. Otherwise a value from Minimum to Maximum, both
        /// included, is drawn; a null generator is replaced by a new Random. Ends given in the
        /// wrong order are taken the right way round.
        /// </summary>
        public int GenerateValue(Random random)
        {
            if (isPinned)
                return value;
            if (random == null)
                random = new Random();
            long low = Math.Min(minimum, maximum);
            long high = Math.Max(minimum, maximum);
            Value = (int)random.NextInt64(low, high + 1);
            return value;
        }

        /// <summary>
        /// Freezes the range on the value last generated (one is generated if none was), so later
        /// GenerateValue calls return it. Does nothing unless IsPinnable.
        /// </summary>
        public void Pin()
        {
            if (!isPinnable || isPinned)
                return;
            if (!isGenerated)
                GenerateValue(null);
            isPinned = true;
        }

        /// <summary>
        /// A new range with both ends shifted by the amount; it is neither pinnable nor pinned.
        /// </summary>
        public static Int32Range operator +(Int32Range range, int amount)
        {
            return new Int32Range { Minimum = range.minimum + amount, Maximum = range.maximum + amount };
        }

        public override string ToString()
        {
            return minimum.ToString() + "-" + maximum.ToString();
        }
    }
}
