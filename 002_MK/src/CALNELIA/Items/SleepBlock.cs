/*
 * A Shield that puts characters to sleep. Awake takes one point of durability through Damage,
 * stores the character as the current sleeper and adds its Id to Sleepers. StopSleep wakes only
 * that latest sleeper, if it is still asleep, and then forgets it.
 */
using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;

using CALNELIA.Common;
using CALNELIA.Characters;
using System.IO;
using System.Xml;

namespace CALNELIA.Items
{
    public class SleepBlock : Shield, Sleepable
    {
        
        #region private fields
        protected GameCharacter _sleeper;
        /// <summary>
        /// Awake adds to this list without checking. A character that activates the block twice
        /// appears twice.
        /// </summary>
        protected List<int> _sleepers = new List<int>();
        
        #endregion
        
        #region public methods
        public override void Init()
        {
            base.Init();
        }
        public override void Term()
        {
            base.Term();
        }
        /// <summary>
        /// The body is empty and does not call base, so the base class's cycle-wait handling never
        /// runs for this block.
        /// </summary>
        public override void handleCycleWaitStop(GameModificationEventArgs<GameTime, Object> gameModificationArgs)
        {
        }

        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }
        public override void Damage(GameTime gameTime, int amount)
        {
            if (this.isStarting)
            {
                // Any hit during startup ends the startup, and durability is still lowered below.
                StopStartUp(gameTime);
            }
            // Positive amounts are flipped so the modifier always lowers durability. For example,
            // 1 becomes -1.
            if (amount > 0)
                amount *= -1;
            ApplyStatisticModifier(ItemStatistic.ItemStatisticType.Durability, amount);
        }

        #region Sleepbock
        public List<int> Sleepers { get { return _sleepers; } }

        /// <summary>
        /// Method to be called when the sleep block is activated
        /// </summary>
        public void Awake(GameTime gameTime, GameCharacter sleeper)
        {
            // Each activation costs this block one hit point and records the character as its
            // sleeper, so StopSleep can wake it.
            Damage(gameTime, 1);
            // This replaces any earlier sleeper, so StopSleep can only wake the most recent one.
            // sleeper must not be null, because its Id is read next.
            _sleeper = sleeper;
            _sleepers.Add(sleeper.Id);
        }

        /// <summary>
        /// Stops the character who sleep is sleeping.
        /// </summary>
        public void StopSleep(GameTime gameTime)
        {
            if (_sleeper != null)
            {
                // The IsSleeping check means a character that is already awake is not told to stop
                // sleeping.
                if (_sleeper.IsSleeping)
                    _sleeper.StopSleep(gameTime);
                // Cleared so that a second StopSleep call does nothing.
                _sleeper = null;
            }
        }

        #endregion
        #region Content life cycle methods

        public override void Resume()
        {
            base.Resume();
        }
        #endregion
        #region Serialization
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
        }
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
        }
        public override void Save(XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);
        }
        public override void Load(XmlReader xmlReader)
        {
            base.Load(xmlReader);
        }
        #endregion
        #endregion
    }
}
