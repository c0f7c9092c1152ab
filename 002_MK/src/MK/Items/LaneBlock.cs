using System.IO;
using System.Xml;

using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

using MK.Common;
using MK.Managers;

using MK.Characters;
using MK.Storage;

namespace MK.Items
{
    /// <summary>
    /// LaneBlock
    /// </summary>
    public class LaneBlock : Shield
    {
        #region Initialization


        /// <summary>
        /// LaneBlock item constructor; assumes new map with no items defined
        /// </summary>
        public LaneBlock() : base() { }

        /// <summary>
        /// New game item; using passed in base item for content information
        /// </summary>
        public LaneBlock(BaseItem baseItem) : base(baseItem) { }

        /// <summary>
        /// init
        /// </summary>
        public override void Init()
        {
            // The base is initialized first, so that usingSprite is ready before it becomes the
            // draw sprite.
            base.Init();
            drawSprite = usingSprite;
            isInUse = true;
        }

        /// <summary>
        /// Term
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
            // The block is released only after the destroy animation has finished, so it is not
            // removed mid-playback.
            if (IsDestroyed && drawSprite.IsPlaybackComplete)
            {
                _canTerm = true;
            }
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
        /// Damage is applied as a negative Durability change whatever the sign passed in; for example, 5 or
        /// -5 both give -5, and 0 has no effect.
        /// </summary>
        public override void Damage(GameTime gameTime, int amount)
        {
            // Taking a hit cancels the start-up phase before the damage is applied.
            if (isStarting)
            {
                StopStartUp(gameTime);
            }
            if (amount > 0)
            {
                amount *= -1;
            }
            ApplyStatisticModifier(ItemStatistic.ItemStatisticType.Durability, amount);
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
