/*
 * A Tower subtype for the trebuchet. Like Shooter, it carries gravity, top speed and range behind
 * get-only properties, and it also adds targeting. Shoot stores the marker to aim at and raises
 * the acquired flag that TargetAcquired reports, while the elevation and on-target flags start
 * false. The other overrides forward to Tower, and Save and Load write none of the targeting
 * state, so a freshly made Treb that is then loaded starts with no marker and no target.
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
    public class Treb : Tower
    {
        private static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        private static string COUNTER_NAME_RECHARGE_WAIT = "RECHARGE_WAIT";

        protected int cycleTime;
        protected int repeatAmount;
        protected int rechargeTime;
        /// <summary>
        /// Set by Shoot in this class and null until then.
        /// </summary>
        protected GameMarker _targetMarker;

        /// <summary>
        /// All three start false; CanElevate and TargetAcquired expose the first two read-only, and
        /// Shoot is what sets _targetAcquired.
        /// </summary>
        protected bool canElevate = false;
        protected bool _targetAcquired = false;
        protected bool _onTarget = false;

        int maxSpeed;
        int maximumRange;

        float gravity = 9.81f;

        #region Initialization

        public Treb() { }

        public Treb(BaseItem baseItem)
            : base(baseItem)
        {
            // The base item goes to Tower for content; gravity is assigned the same 9.81 that the
            // initializer gives.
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

        #region Properties

        /// <summary>
        /// CanElevate
        /// </summary>
        public bool CanElevate
        {
            get { return canElevate;}
        }

        /// <summary>
        /// TargetAcquired
        /// </summary>
        public bool TargetAcquired
        {
            get { return _targetAcquired; }
        }
        #endregion

        #region Update and Draw
        /// <summary>
        /// Draw
        /// </summary>
        /// <param name="gameTime"></param>
        /// <param name="spriteBatch"></param>
        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }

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

        /// <summary>
        /// Records the marker and flags the target as acquired without reading gameTime; a second
        /// call replaces the first marker, and a null marker is stored as given while still setting
        /// the flag.
        /// </summary>
        public void Shoot(GameTime gameTime, GameMarker marker)
        {
            _targetMarker = marker;
            _targetAcquired = true;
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
            // Adds nothing to Tower's stream, so a saved and loaded Treb keeps only Tower's state;
            // a new field that must persist needs matching writes and reads in the same order.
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
