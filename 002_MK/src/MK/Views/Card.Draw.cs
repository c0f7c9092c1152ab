using System;
using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using MK.Common;
using MK.Managers;
using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// The card's textures, fonts and sprites, its timers and its drawing.
    /// </summary>
    public partial class Card
    {
        /// <summary>
        /// The size of a card's face at scale 1.
        /// </summary>
        public static readonly Point Size = new Point(140, 160);

        /// <summary>
        /// Shades of the faces; the placeholder faces are plain white.
        /// </summary>
        private static readonly Color _CanSelectColor = Color.SteelBlue;
        private static readonly Color _CannotSelectColor = Color.DimGray;
        private static readonly Color _CoolDownColor = Color.DarkSlateGray;
        private static readonly Color _SpinColor = Color.MediumPurple;
        private static readonly Color _LockedColor = Color.Black;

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
        /// The line under the text: a kard's energy cost.
        /// </summary>
        public string SubText
        {
            get { return subText; }
            set { subText = value; }
        }

        /// <summary>
        /// Milliseconds the card cools down after it is used.
        /// </summary>
        public int RechargeTime
        {
            get { return rechargeTime; }
            set { rechargeTime = value; }
        }

        /// <summary>
        /// The card's two timers: its spin and its cool-down; either ending lets it be chosen.
        /// </summary>
        protected ThresholdCounters createCounters()
        {
            ThresholdCounters counters = new ThresholdCounters();
            counters.Add(COUNTER_NAME_SPIN_STOP, defaultSpinTime, handleSpinStop);
            counters.Add(COUNTER_NAME_COOLDOWN_WAIT, rechargeTime, handleCoolDownStop);
            return counters;
        }

        protected virtual void handleSpinStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            canChoose = true;
            if (SpinStop != null)
            {
                SpinStop(this, EventArgs.Empty);
            }
        }

        private void handleCoolDownStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            canChoose = true;
        }

        /// <summary>
        /// Counts the spin and the cool-down.
        /// </summary>
        public void Update(GameTime gameTime)
        {
            _counters.Update(gameTime);
        }

        /// <summary>
        /// The card takes the focus and tells its HasFocus handlers.
        /// </summary>
        public void OnFocus()
        {
            if (HasFocus != null)
            {
                HasFocus(this, EventArgs.Empty);
            }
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
        /// Draws the card's face for its state (locked, spinning, cooling down with the seconds
        /// left, or whether it can be selected) at the scale, its text on top and its cost under
        /// it (in the card's font when it has no cost font); a card not selected is drawn darker.
        /// </summary>
        public void Draw(SpriteBatch spriteBatch, Vector2 position, float scale, bool isSelected, GameTime gameTime)
        {
            Rectangle face = new Rectangle((int)position.X, (int)position.Y, (int)(Size.X * scale), (int)(Size.Y * scale));
            Texture2D texture = canSelect ? canSelectTexture : cannotSelectTexture;
            Color color = canSelect ? _CanSelectColor : _CannotSelectColor;
            string caption = subText;
            if (isLocked)
            {
                texture = lockedTexture;
                color = _LockedColor;
            }
            else if (IsSpinning)
            {
                texture = spinDownTexture ?? texture;
                color = _SpinColor;
                caption = "?";
            }
            else if (CoolDownCounter.IsCounting)
            {
                texture = coolDownTexture;
                color = _CoolDownColor;
                caption = Math.Ceiling(CoolDownCounter.Remaining.TotalSeconds) + "s";
            }

            if (!isSelected)
                color = Color.Lerp(color, Color.Black, 0.35f);
            if (texture != null)
                spriteBatch.Draw(texture, face, color);
            drawLine(spriteBatch, spriteFont, text, face, face.Top + 4);
            SpriteFont captionFont = costFont ?? spriteFont;
            if (captionFont != null)
                drawLine(spriteBatch, captionFont, caption, face, face.Bottom - captionFont.LineSpacing - 4);
        }

        /// <summary>
        /// A line of text centred on the face, made smaller to fit its width.
        /// </summary>
        private static void drawLine(SpriteBatch spriteBatch, SpriteFont font, string line, Rectangle face, int y)
        {
            if (font == null || String.IsNullOrEmpty(line))
                return;
            Vector2 size = font.MeasureString(line);
            float fit = Math.Min(1f, (face.Width - 8) / size.X);
            Vector2 position = new Vector2(face.Center.X - size.X * fit / 2, y);
            spriteBatch.DrawString(font, line, position, Color.White, 0f, Vector2.Zero, fit, SpriteEffects.None, 0f);
        }

        /// <summary>
        /// Writes the texts, the kard's content name, the states, the texture names and the
        /// counters; Load reads the same order.
        /// </summary>
        public virtual void Save(BinaryWriter writer)
        {
            BaseItem kard = item as BaseItem;
            if (kard != null)
                itemContentName = kard.Name;
            writer.Write(text ?? "");
            writer.Write(subText ?? "");
            writer.Write(itemContentName ?? "");
            writer.Write(isChosen);
            writer.Write(canChoose);
            writer.Write(canSelect);
            writer.Write(isLocked);
            writer.Write(_isNew);
            writer.Write(ordinal);
            writer.Write(rechargeTime);
            writer.Write(canSelectTextureName ?? "");
            writer.Write(cannotSelectTextureName ?? "");
            writer.Write(coolDownTextureName ?? "");
            writer.Write(lockedTextureName ?? "");
            _counters.Save(writer);
        }

        /// <summary>
        /// Reads what Save wrote; the kard comes back by name from the content cache, and
        /// ReloadTextures brings the textures.
        /// </summary>
        public virtual void Load(BinaryReader reader)
        {
            text = reader.ReadString();
            subText = reader.ReadString();
            itemContentName = reader.ReadString();
            item = itemContentName.Length > 0 ? ContentCacheManager.GetItemContent(itemContentName) : null;
            isChosen = reader.ReadBoolean();
            canChoose = reader.ReadBoolean();
            canSelect = reader.ReadBoolean();
            isLocked = reader.ReadBoolean();
            _isNew = reader.ReadBoolean();
            ordinal = reader.ReadInt32();
            rechargeTime = reader.ReadInt32();
            canSelectTextureName = reader.ReadString();
            cannotSelectTextureName = reader.ReadString();
            coolDownTextureName = reader.ReadString();
            lockedTextureName = reader.ReadString();
            _counters.Load(reader);
        }
    }
}
