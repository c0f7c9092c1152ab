using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.Xna.Framework;
using CALNELIA.Common;

namespace MK.Common
{
    /// <summary>
    /// A set of ThresholdCounter kept by name (the COUNTER_NAME_* constants), updated, paused
    /// and continued together.
    /// </summary>
    public class ThresholdCounters
    {
        private readonly List<ThresholdCounter> counters = new List<ThresholdCounter>();

        public ThresholdCounters()
        {
        }

        #region Access

        public int Count
        {
            get { return counters.Count; }
        }

        /// <summary>
        /// The counter of that name, or null when there is none.
        /// </summary>
        public ThresholdCounter this[string name]
        {
            get
            {
                int index = indexOf(name);
                return index < 0 ? null : counters[index];
            }
        }

        public bool Contains(string name)
        {
            return indexOf(name) >= 0;
        }

        /// <summary>
        /// Adds the counter. If one of the same name is there already (a loaded one), the given
        /// counter takes its counting state and replaces it.
        /// </summary>
        /// <returns>The counter given.</returns>
        public ThresholdCounter Add(ThresholdCounter counter)
        {
            int index = indexOf(counter.Name);
            if (index < 0)
            {
                counters.Add(counter);
            }
            else
            {
                counter.TakeStateOf(counters[index]);
                counters[index] = counter;
            }
            return counter;
        }

        /// <summary>
        /// Adds a counter without a threshold: it is started with a delay. If one of that name is
        /// there already, only its stop handler is set.
        /// </summary>
        public ThresholdCounter Add(string name, System.Action<GameModificationEventArgs<GameTime, object>> stopHandler)
        {
            ThresholdCounter counter = this[name];
            if (counter == null)
                return Add(new ThresholdCounter(name, 0, stopHandler));

            counter.StopHandler = stopHandler;
            return counter;
        }

        /// <summary>
        /// Adds a counter with a threshold in milliseconds. If one of that name is there already (a
        /// loaded one), its threshold and stop handler are set and its counting state is kept.
        /// </summary>
        public ThresholdCounter Add(string name, int threshold, System.Action<GameModificationEventArgs<GameTime, object>> stopHandler)
        {
            ThresholdCounter counter = this[name];
            if (counter == null)
                return Add(new ThresholdCounter(name, threshold, stopHandler));

            counter.Threshold = threshold;
            counter.StopHandler = stopHandler;
            return counter;
        }

        private int indexOf(string name)
        {
            return counters.FindIndex(delegate(ThresholdCounter counter) { return counter.Name == name; });
        }

        #endregion

        #region Counting

        /// <summary>
        /// Starts the named counter on its threshold.
        /// </summary>
        /// <exception cref="KeyNotFoundException">No counter has that name.</exception>
        public void Start(string name, GameTime gameTime)
        {
            ThresholdCounter counter = this[name];
            if (counter == null)
                throw new KeyNotFoundException("No threshold counter named " + name + ".");

            counter.Start(gameTime);
        }

        /// <summary>
        /// Starts the named counter on the given delay in milliseconds; a counter of that name
        /// without a stop handler is added when there is none.
        /// </summary>
        public void Start(string name, GameTime gameTime, int delay)
        {
            ThresholdCounter counter = this[name] ?? Add(new ThresholdCounter(name, delay));
            counter.Start(gameTime, delay);
        }

        /// <summary>
        /// Stops the named counter, if there is one, without calling its stop handler.
        /// </summary>
        public void Stop(string name)
        {
            ThresholdCounter counter = this[name];
            if (counter != null)
                counter.Stop();
        }

        /// <summary>
        /// False also when no counter has that name.
        /// </summary>
        public bool IsCounting(string name)
        {
            ThresholdCounter counter = this[name];
            return counter != null && counter.IsCounting;
        }

        /// <summary>
        /// Updates every counter. Stop handlers may start, stop or add counters meanwhile, so the
        /// counters of the moment are gone through from a copy.
        /// </summary>
        public void Update(GameTime gameTime)
        {
            foreach (ThresholdCounter counter in counters.ToArray())
            {
                counter.Update(gameTime);
            }
        }

        public void Pause(GameTime gameTime)
        {
            foreach (ThresholdCounter counter in counters.ToArray())
            {
                counter.Pause(gameTime);
            }
        }

        public void Continue(GameTime gameTime)
        {
            foreach (ThresholdCounter counter in counters.ToArray())
            {
                counter.Continue(gameTime);
            }
        }

        /// <summary>
        /// Stops every counter, without calling stop handlers, and removes them all. The game time
        /// is not used and may be null.
        /// </summary>
        public void Term(GameTime gameTime)
        {
            foreach (ThresholdCounter counter in counters)
            {
                counter.Stop();
                counter.StopHandler = null;
            }
            counters.Clear();
        }

        #endregion

        #region Load and Save

        /// <summary>
        /// Writes the number of counters, then each counter (ThresholdCounter.Save).
        /// </summary>
        public void Save(BinaryWriter writer)
        {
            writer.Write(counters.Count);
            foreach (ThresholdCounter counter in counters)
            {
                counter.Save(writer);
            }
        }

        /// <summary>
        /// Reads counters written by Save. A counter of a name already here takes the loaded
        /// threshold and state and keeps its handler; the others come without stop handlers, and
        /// a later Add of the same name attaches the handler and keeps the loaded state.
        /// </summary>
        public void Load(BinaryReader reader)
        {
            int count = reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                ThresholdCounter loaded = ThresholdCounter.Load(reader);
                ThresholdCounter present = this[loaded.Name];
                if (present == null)
                {
                    counters.Add(loaded);
                }
                else
                {
                    present.Threshold = loaded.Threshold;
                    present.TakeStateOf(loaded);
                }
            }
        }

        #endregion
    }
}
