/*
 * A tower that carries a launch's settings: explosion type and range, the cycle, repeat, recharge
 * and explosion wait times, whether it can elevate, gravity, maximum speed and range, and whether
 * it can be reclaimed. Binary Load and Save keep these in one fixed order after the tower's own
 * fields, with the projectile content stored by name and fetched back from the content cache.
 * Update, Draw and the XML methods only pass to the tower.
 */
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using MK.Characters;
using MK.Common;
using MK.Managers;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    public class Launcher : Tower, Reclaimable
    {
        protected Explosion.ExplosionTypeOptions explosionType;
        protected int explosionRange;
        protected int cycleTime;
        protected int repeatsThisUse;
        protected int rechargeTime;
        protected int explosionWaitTime;
        protected bool canElevate;
        
        private int maxSpeed;
        private int maximumRange;
        
        protected int pumpAmountPerCycle = 1;
        protected int repeatTime = 200;
        protected bool _canReclaim;
        private float gravity = 9.81f;

        /// <summary>
        /// Names of the wait counters; static fields, so every launcher shares them.
        /// </summary>
        private static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        private static string COUNTER_NAME_REPEAT_WAIT = "REPEAT_WAIT";
        private static string COUNTER_NAME_RECHARGE_WAIT = "RECHARGE_WAIT";
        private static string COUNTER_NAME_EXPLOSION_WAIT = "EXPLOSION_WAIT";

        public Launcher()
        {
        }

        /// <summary>
        /// A launcher built from content starts with one pump per cycle, a repeat time of 200 and
        /// gravity 9.81; a binary Load later replaces the repeat time and gravity with saved
        /// values.
        /// </summary>
        public Launcher(BaseItem baseItem) : base(baseItem)
        {
            pumpAmountPerCycle = 1;
            repeatTime = 200;
            gravity = 9.81f;
        }

        #region Termination

        public override void Term()
        {
            base.Term();
        }

        #endregion Termination

        #region Accessors

        public bool CanElevate
        {
            get { return canElevate; }
        }

        #endregion Accessors

        #region Update and Draw

        /// <summary>
        /// Allows the game component to update itself.
        /// </summary>
        /// <param name="gameTime">Provides a snapshot of timing values.</param>
        public override void Update(GameTime gameTime)
        {
            base.Update(gameTime);
        }

        /// <summary>
        /// Called when the game should draw itself.
        /// </summary>
        /// <param name="gameTime">Provides a snapshot of timing values.</param>
		public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
		{
            base.Draw(gameTime,spriteBatch);
		}

        #endregion Update and Draw

        #region Generated Accessors

        public float Gravity
        {
            get { return gravity; }
        }
        public int MaxSpeed
        {
            get { return maxSpeed; }
        }
        public int MaximumRange
        {
            get { return maximumRange; }
        }
        public bool CanReclaim
        {
            get { return _canReclaim; }
        }

        #endregion Generated Accessors

        #region Serialization

        /// <summary>
        /// Must read in exactly Save's order and types; moving or adding a field on one side only
        /// shifts every later value.
        /// </summary>
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
          
            // The explosion type is stored as its integer value, so renumbering the enum changes
            // what old saves mean.
            explosionType = (Explosion.ExplosionTypeOptions)reader.ReadInt32();
            // A false flag means no name follows and leaves projectileContent as the tower had it.
            if (reader.ReadBoolean())
            {
                projectileContent = ContentCacheManager.GetItemContent(reader.ReadString());
            }
            explosionRange = reader.ReadInt32();
            cycleTime = reader.ReadInt32();
            repeatTime = reader.ReadInt32();
            repeatsThisUse = reader.ReadInt32();
            rechargeTime = reader.ReadInt32();
            explosionWaitTime = reader.ReadInt32();
            canElevate = reader.ReadBoolean();
            // Gravity is read as a 4-byte float, matching Save's Write of a float field.
            gravity = reader.ReadSingle();
            maxSpeed = reader.ReadInt32();
            maximumRange = reader.ReadInt32();
            _canReclaim = reader.ReadBoolean();
        }

        /// <summary>
        /// Writes what Load reads, in its order; the projectile content goes by name after a flag
        /// for its presence.
        /// </summary>
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);

            // Written as int so Load can cast it back to the enum.
            writer.Write((int)explosionType);
            // Without projectile content only the false flag is written, so Load reads no name.
            if (projectileContent == null)
            {
                writer.Write(false);
            }
            else
            {
                writer.Write(true);
                // The content's name is the key Load hands to the content cache to find it again.
                writer.Write(projectileContent.Name);
            }
            writer.Write(explosionRange);
            writer.Write(cycleTime);
            writer.Write(repeatTime);
            writer.Write(repeatsThisUse);
            writer.Write(rechargeTime);
            writer.Write(explosionWaitTime);
            writer.Write(canElevate);
            writer.Write(gravity);
            writer.Write(maxSpeed);
            writer.Write(maximumRange);
            writer.Write(_canReclaim);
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
    }
}
