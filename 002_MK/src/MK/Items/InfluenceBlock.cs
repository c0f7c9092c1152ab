/*
 * A Shield whose Damage becomes a modifier on its MaxDamagePerHit statistic; update, draw and XML
 * saving pass straight to the shield.
 */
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
    public class InfluenceBlock : Shield
    {
        protected int _influenceCycleTime;
        /// <summary>
        /// Counter name for the influence wait; static, so every block shares it.
        /// </summary>
        protected static string COUNTER_NAME_INFLUENCE_WAIT = "INFLUENCE_WAIT";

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

        #region Inflictors

        public override void Damage(GameTime gameTime, int amount)
        {
            // A hit taken while starting up ends the start-up first.
            if (isStarting)
                StopStartUp(gameTime);
            // Positive amounts are negated, e.g. 15 becomes -15, while zero and negative ones pass
            // unchanged, so the modifier applied is never above zero.
            if (amount > 0)
                amount = amount * -1;

            ApplyStatisticModifier(ItemStatistic.ItemStatisticType.MaxDamagePerHit, amount);
        }

        #endregion Inflictors

        #region Serialization

        public override void Save(System.Xml.XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);
            
        }

        public override void Load(System.Xml.XmlReader xmlReader)
        {
            base.Load(xmlReader);

        }


        #endregion
    }
}
