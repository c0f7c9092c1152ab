/*
 * A Shield that can explode once its startup has stopped. handleStartupStop turns on the explode
 * flag. While that flag is on, Update calls StartExplode on each call for an automated block.
 * Damage explodes a non-automated block and otherwise takes the hit off durability. The binary
 * Save and Load add five fields after the base data and must keep the same order.
 */
using System;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;

using CALNELIA.Common;
using CALNELIA.World;
using CALNELIA.Characters;
using CALNELIA.Managers;
using System.IO;
using System.Xml;

namespace CALNELIA.Items
{
    public partial class ExplosiveBlock : Shield
    {

        #region private fields
                  
        protected int cycleTime;
        
        protected bool _isMuffled;
        protected bool _canExplode;
        protected bool _isExploding;
        protected bool _canReclaim;
        private static String COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        #endregion

        #region Construction and Initialization
        
        public ExplosiveBlock() { }
        public ExplosiveBlock(BaseItem baseItem) : base(baseItem)
        { }
        
        #endregion
        

        #region public methods

        public override void Init()
        {
            base.Init();
            // Draws with the idle sprite right after initialisation, since no other sprite has
            // been chosen yet.
            drawSprite = this.idleSprite;
            // The EffectiveRange attribute sets how far this block reaches.
            effectiveTargetDistance = GetCurrentAttributeValue(ItemAttribute.ItemAttributeType.EffectiveRange);
        }
        public override void Term()
        {
            base.Term();
        }

        /// <summary>
        /// Once the startup has stopped, the block becomes able to explode.
        /// </summary>
        public override void handleStartupStop(GameModificationEventArgs<GameTime, Object> gameModificationArgs)
        {
            base.handleStartupStop(gameModificationArgs);
            // The base handler runs first, so the flag turns on only if it left isStarting false.
            if (!isStarting)
            {
                _canExplode = true;
            }
        }

        public override void Update(GameTime gameTime)
        {
            // Runs before base.Update, so an explosion started here is in place for the base
            // update in the same frame.
            if (isAutomated && _canExplode)
            {
                //ExplosiveShield's will explode to reclaim automatically
                StartExplode(gameTime);
            }
            base.Update(gameTime);
        }
                
        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }
        #region scripted method overrides
        public override void Damage(GameTime gameTime, int amount)
        {
            if (!IsDestroyed)
            {
                // All three must hold. If any fails, for example a block still starting or an
                // automated one, the hit goes to durability instead.
                if (!this.isStarting && !isAutomated && _canExplode)
                {
                    StartExplode(gameTime);
                }
                else
                {
                    // The modifier must be negative to lower durability. A hit of 5 becomes -5,
                    // and -5 stays -5.
                    if (amount > 0)
                        amount *= -1;
                    ApplyStatisticModifier(ItemStatistic.ItemStatisticType.Durability, amount);
                }
            }
        }

        public override Boolean CanReclaim
        {
            get
            {
                return _canReclaim;
            }
        }

        #endregion
        #endregion

        #region Content life cycle methods

        public override void Resume()
        {
            base.Resume();
        }
        #endregion
        #region public Methods
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
            // Reads in the same order Save writes: cycle time, then can-explode, can-reclaim,
            // muffled and exploding.
            cycleTime = reader.ReadInt32();
            _canExplode = reader.ReadBoolean();
            _canReclaim = reader.ReadBoolean();
            _isMuffled = reader.ReadBoolean();
            _isExploding = reader.ReadBoolean();
        }
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
            writer.Write(cycleTime);
            writer.Write(_canExplode);
            writer.Write(_canReclaim);
            writer.Write(_isMuffled);
            writer.Write(_isExploding);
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
