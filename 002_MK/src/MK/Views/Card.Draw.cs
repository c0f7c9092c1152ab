using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using MK.Common;
using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// The card's textures, fonts and sprites, its timers and its drawing.
    /// </summary>
    public partial class Card
    {
        protected Texture2D canSelectTexture;
        protected Texture2D cannotSelectTexture;
        protected Texture2D coolDownTexture;
        protected Texture2D lockedTexture;
        protected Texture2D spinAvailableTexture;
        protected Texture2D spinNotAvailableTexture;
        protected Texture2D spinDownTexture;
        protected SpriteFont spriteFont;
        protected SpriteFont costFont;
        protected AnimatingSpriteContent sprite;
        protected AnimatingSpriteContent tumbler;

        /// <summary>
        /// The card's two timers: its spin and its cool-down.
        /// </summary>
        protected ThresholdCounters createCounters()
        {
            ThresholdCounters counters = new ThresholdCounters();
            counters.Add(new ThresholdCounter(COUNTER_NAME_SPIN_STOP, defaultSpinTime));
            counters.Add(new ThresholdCounter(COUNTER_NAME_COOLDOWN_WAIT, rechargeTime));
            return counters;
        }

        /// <summary>
        /// Lets the textures and sprites go; ReloadTextures brings the textures back.
        /// </summary>
        protected void TermGraphics()
        {
            canSelectTexture = null;
            cannotSelectTexture = null;
            coolDownTexture = null;
            lockedTexture = null;
            sprite = null;
        }

        /// <summary>
        /// Draws the card's face for its state (locked, cooling down, or whether it can be
        /// selected) at the scale, and its text over it; a card not selected is drawn dimmer.
        /// </summary>
        public void Draw(SpriteBatch spriteBatch, Vector2 position, float scale, bool isSelected, GameTime gameTime)
        {
            Texture2D texture = canSelect ? canSelectTexture : cannotSelectTexture;
            if (isLocked)
                texture = lockedTexture;
            else if (_counters.IsCounting(COUNTER_NAME_COOLDOWN_WAIT))
                texture = coolDownTexture;

            Color color = isSelected ? Color.White : Color.LightGray;
            if (texture != null)
                spriteBatch.Draw(texture, position, null, color, 0f, Vector2.Zero, scale, SpriteEffects.None, 0f);
            if (spriteFont != null && text != null)
                spriteBatch.DrawString(spriteFont, text, position, color, 0f, Vector2.Zero, scale, SpriteEffects.None, 0f);
        }
    }
}
