/*
 * A tower that is drawn only while it reclaims: StartReclaim sets the flag, points the drawn
 * sprite at the using sprite and plays its UseNormal animation. Binary saves add the reclaiming
 * flag and, behind a presence flag, the id of the reclaimed item.
 */
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Characters;
using MK.Common;
using MK.Managers;
using MK.World;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    public class Reclaimer : Tower
    {
        protected bool _isReclaiming;
        private int reclaimItemId;

        public Reclaimer()
        {
        }

        public Reclaimer(BaseItem baseItem) : base(baseItem)
        {
        }

        #region Update and Draw

        /// <summary>
        /// Called when the game should draw itself.
        /// </summary>
        /// <param name="gameTime">Provides a snapshot of timing values.</param>
        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            // Until StartReclaim is called nothing is drawn, not even the tower's base drawing.
            if (_isReclaiming)
                base.Draw(gameTime, spriteBatch);
        }

      

        #endregion

        #region Activation and Deactivation
        public void StartReclaim(GameTime gameTime)
        {
            _isReclaiming = true;
            // The animation is started on drawSprite after it is pointed at usingSprite, so it
            // plays on the using sprite.
            drawSprite = usingSprite;
            drawSprite.PlayAnimation("UseNormal");
        }


        #endregion

        #region Serialization
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
            _isReclaiming = reader.ReadBoolean();
            // A false flag leaves reclaimItemId as it was, 0 for a fresh reclaimer.
            if (reader.ReadBoolean())
            {
                reclaimItemId = reader.ReadInt32();
            }
        }

        /// <summary>
        /// Writes what Load reads; the reclaimed item's id follows a flag, absent while there is
        /// none (ids start at 1).
        /// </summary>
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
            writer.Write(_isReclaiming);
            // Zero stands for no reclaimed item, so only the false flag is written.
            if (reclaimItemId == 0)
            {
                writer.Write(false);
            }
            else
            {
                writer.Write(true);
                writer.Write(reclaimItemId);
            }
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
