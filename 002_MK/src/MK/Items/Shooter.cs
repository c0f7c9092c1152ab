/*
 * A Tower subtype for the arcade shooters that adds a gravity value, a top speed and a maximum
 * range, which other code reads through get-only properties. Every lifecycle, update, draw, resume
 * and save/load override forwards to Tower unchanged, so a Shooter behaves, draws and saves
 * exactly as its Tower base does.
 */
using System.IO;
using System.Xml;


using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;
using MK.Characters;
using MK.Common;
using MK.Managers;
using MK.Storage;
using MK.World;

namespace MK.Items
{
    /// <summary>
    /// Arcade shooter items
    /// </summary>
    public class Shooter : Tower
    {
        /// <summary>
        /// Counter names that sit with the timing fields below; Treb declares the same two strings.
        /// </summary>
        private static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        private static string COUNTER_NAME_RECHARGE_WAIT = "RECHARGE_WAIT";

        protected int cycleTime;
        protected int repeatAmount;
        protected int rechargeTime;

        /// <summary>
        /// Private; outside code reads them only through MaxSpeed and MaximumRange.
        /// </summary>
        int maxSpeed;
        int maximumRange;

        /// <summary>
        /// The field initializer runs for either constructor, so Gravity reads 9.81 however the
        /// object is built.
        /// </summary>
        float gravity = 9.81f;

        #region Initialization

        public Shooter() { }

        /// <summary>
        /// Hands the base item to Tower for its content; the gravity assignment repeats the
        /// initializer's value.
        /// </summary>
        public Shooter(BaseItem baseItem)
            : base(baseItem)
        {
            gravity = 9.81f;
        }

        /// <summary>
        /// Terminate
        /// </summary>
        public override void Term()
        {
            base.Term();
        }
        #endregion
        #region Update and Draw

        /// <summary>
        /// Update
        /// </summary>
        /// <param name="gameTime"></param>
        public override void Update(GameTime gameTime)
        {
            base.Update(gameTime);
        }

        /// <summary>
        /// Draw
        /// </summary>
        /// <param name="gameTime"></param>
        /// <param name="spriteBatch"></param>
        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }

        /// <summary>
        /// Read-only with no setter, so only code inside the class can change the value.
        /// </summary>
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

        #endregion
        #region Resume
        /// <summary>
        /// Resume
        /// </summary>
        public override void Resume()
        {
            base.Resume();
        }
        #endregion


        #region Save/Load
        /// <summary>
        /// Load
        /// </summary>
        /// <param name="reader"></param>
        public override void Load(BinaryReader reader)
        {
            // Shooter adds no fields to the stream, so its Load and Save stay symmetric only as
            // long as Tower's pair does; any new field must be written and read in the same order
            // in both.
            base.Load(reader);
        }

        /// <summary>
        /// Save
        /// </summary>
        /// <param name="writer"></param>
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
        }
        /// <summary>
        /// Save to xml format
        /// </summary>
        /// <param name="xmlWriter"></param>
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
