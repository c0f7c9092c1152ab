using System;
using System.IO;
using Microsoft.Xna.Framework;
using CALNELIA.Common;

namespace MK.Common
{
    /// <summary>
    /// A named countdown timer. Start counts a delay down on the game clock
    /// (GameTime.TotalGameTime); the Update that finds it run out stops the counter and calls
    /// StopHandler once, with the GameTime as value and the counter's name as amount.
    /// </summary>
    public class ThresholdCounter
    {
        #region Fields

        private readonly string name;
        private int threshold;
        private bool isCounting;
        private bool isPaused;
        /// <summary>
        /// Time still to count. It is brought up to date by Update, Pause and Stop.
        /// </summary>
        private TimeSpan remaining;
        /// <summary>
        /// The game clock when remaining was last brought up to date. Without one (a loaded
        /// counter, a null GameTime) the next Update only takes the clock and counts from there.
        /// </summary>
        private TimeSpan lastTime;
        private bool hasLastTime;

        #endregion

        #region Initialization

        public ThresholdCounter(string name)
            : this(name, 0, null)
        {
        }

        public ThresholdCounter(string name, int threshold)
            : this(name, threshold, null)
        {
        }

        /// <param name="name">The key of the counter in a ThresholdCounters.</param>
        /// <param name="threshold">The delay in milliseconds Start(gameTime) counts; 0 for none.</param>
        /// <param name="stopHandler">Called once each time the counter runs out; may be null.</param>
        public ThresholdCounter(string name, int threshold, System.Action<GameModificationEventArgs<GameTime, object>> stopHandler)
        {
            this.name = name;
            this.threshold = threshold;
            StopHandler = stopHandler;
        }

        #endregion

        #region Properties

        public string Name
        {
            get { return name; }
        }

        /// <summary>
        /// The delay, in milliseconds, that Start(gameTime) counts.
        /// </summary>
        public int Threshold
        {
            get { return threshold; }
            set { threshold = value; }
        }

        /// <summary>
        /// Called when the counter runs out, after it has stopped counting, so the handler may
        /// start it again.
        /// </summary>
        public System.Action<GameModificationEventArgs<GameTime, object>> StopHandler { get; set; }

        public bool IsCounting
        {
            get { return isCounting; }
        }

        public bool IsPaused
        {
            get { return isPaused; }
        }

        /// <summary>
        /// The time still to count, as of the last Update, Pause or Stop.
        /// </summary>
        public TimeSpan Remaining
        {
            get { return remaining; }
        }

        #endregion

        #region Counting

        /// <summary>
        /// Starts, or restarts, counting the threshold from now.
        /// </summary>
        public void Start(GameTime gameTime)
        {
            Start(gameTime, threshold);
        }

        /// <summary>
        /// Starts, or restarts, counting delay milliseconds from now; a delay of zero or less runs
        /// out at the next Update.
        /// </summary>
        public void Start(GameTime gameTime, int delay)
        {
            remaining = TimeSpan.FromMilliseconds(Math.Max(0, delay));
            isCounting = true;
            isPaused = false;
            takeClock(gameTime);
        }

        /// <summary>
        /// Stops counting without calling the stop handler.
        /// </summary>
        public void Stop()
        {
            isCounting = false;
            isPaused = false;
            remaining = TimeSpan.Zero;
        }

        /// <summary>
        /// Freezes the remaining time until Continue.
        /// </summary>
        public void Pause(GameTime gameTime)
        {
            if (!isCounting || isPaused)
                return;

            advance(gameTime);
            isPaused = true;
        }

        /// <summary>
        /// Counts the time that remained at Pause on from now.
        /// </summary>
        public void Continue(GameTime gameTime)
        {
            if (!isPaused)
                return;

            isPaused = false;
            takeClock(gameTime);
        }

        /// <summary>
        /// Counts the time since the last call down and, when none remains, stops and calls the
        /// stop handler.
        /// </summary>
        public void Update(GameTime gameTime)
        {
            if (!isCounting || isPaused || gameTime == null)
                return;

            advance(gameTime);

            if (remaining <= TimeSpan.Zero)
            {
                remaining = TimeSpan.Zero;
                isCounting = false;

                if (StopHandler != null)
                {
                    StopHandler(new GameModificationEventArgs<GameTime, object>(gameTime, name));
                }
            }
        }

        private void advance(GameTime gameTime)
        {
            if (gameTime == null)
                return;

            if (hasLastTime)
            {
                TimeSpan elapsed = gameTime.TotalGameTime - lastTime;
                if (elapsed > TimeSpan.Zero)
                    remaining -= elapsed;
            }
            takeClock(gameTime);
        }

        private void takeClock(GameTime gameTime)
        {
            hasLastTime = gameTime != null;
            if (hasLastTime)
                lastTime = gameTime.TotalGameTime;
        }

        /// <summary>
        /// Takes the counting state (not the name, threshold or handler) of another counter.
        /// </summary>
        internal void TakeStateOf(ThresholdCounter other)
        {
            isCounting = other.isCounting;
            isPaused = other.isPaused;
            remaining = other.remaining;
            lastTime = other.lastTime;
            hasLastTime = other.hasLastTime;
        }

        #endregion

        #region Load and Save

        /// <summary>
        /// Writes name, threshold, remaining milliseconds and the counting flag.
        /// </summary>
        public void Save(BinaryWriter writer)
        {
            writer.Write(name);
            writer.Write(threshold);
            writer.Write(remaining.TotalMilliseconds);
            writer.Write(isCounting);
        }

        /// <summary>
        /// Reads a counter written by Save, without a stop handler. A counting one goes on
        /// counting its remaining time from the first Update after loading.
        /// </summary>
        public static ThresholdCounter Load(BinaryReader reader)
        {
            ThresholdCounter counter = new ThresholdCounter(reader.ReadString(), reader.ReadInt32());
            counter.remaining = TimeSpan.FromMilliseconds(reader.ReadDouble());
            counter.isCounting = reader.ReadBoolean();
            return counter;
        }

        #endregion
    }
}
