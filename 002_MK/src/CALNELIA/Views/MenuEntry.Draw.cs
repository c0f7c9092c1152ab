using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Views
{
    /// <summary>
    /// The drawing and the events of a menu entry.
    /// </summary>
    public partial class MenuEntry
    {
        private SpriteFont spriteFont;
        private SpriteFont descriptionFont;
        private Texture2D activeTexture;

        /// <summary>
        /// Constructs a new, active menu entry with the given text.
        /// </summary>
        public MenuEntry(string text)
        {
            this.text = text;
            this.isActive = true;
        }

        /// <summary>
        /// Raises Selected; a locked or inactive entry cannot be chosen.
        /// </summary>
        public virtual void OnSelectEntry()
        {
            if (isLocked || !isActive)
                return;

            if (Selected != null)
                Selected(this, EventArgs.Empty);
        }

        /// <summary>
        /// Raises HasFocus.
        /// </summary>
        public virtual void OnFocusEntry()
        {
            if (HasFocus != null)
                HasFocus(this, EventArgs.Empty);
        }

        /// <summary>
        /// The area the entry covers on the screen, for the mouse.
        /// </summary>
        public virtual Rectangle GetBounds()
        {
            Vector2 size = Font.MeasureString(text ?? "");
            if (activeTexture != null)
                size = Vector2.Max(size, new Vector2(activeTexture.Width, activeTexture.Height));
            return new Rectangle((int)position.X, (int)position.Y, (int)size.X, (int)size.Y);
        }

        /// <summary>
        /// Draws the entry: its texture (the selected, locked or inactive one where set), then
        /// its text (greyed when locked or inactive, in the focus's tint still), and the
        /// description under the selected entry.
        /// </summary>
        public virtual void Draw(MenuScreen screen, bool isSelected, GameTime gameTime)
        {
            SpriteBatch spriteBatch = screen.ScreenManager.SpriteBatch;
            Color fade = Color.White * (screen.TransitionAlpha / 255f);

            Texture2D texture = activeTexture;
            if (isLocked && LockedTexture != null)
                texture = LockedTexture;
            else if (!isActive && InactiveTexture != null)
                texture = InactiveTexture;
            else if (isSelected && SelectedTexture != null)
                texture = SelectedTexture;

            if (texture != null)
                spriteBatch.Draw(texture, position, fade);

            if (Font != null && !String.IsNullOrEmpty(text))
            {
                Color color = isSelected ? selectedTextColor : notSelectedTextColor;
                if (!isActive || isLocked)
                    color = Color.Lerp(color, Color.Gray, 0.6f);
                spriteBatch.DrawString(Font, text, getTextPosition(texture), color * (screen.TransitionAlpha / 255f));
            }

            if (isSelected && descriptionFont != null && !String.IsNullOrEmpty(description))
            {
                spriteBatch.DrawString(descriptionFont, description, screen.DescriptionPosition, descriptionColor * (screen.TransitionAlpha / 255f));
            }
        }

        private Vector2 getTextPosition(Texture2D texture)
        {
            if (texture == null)
                return position;

            Vector2 size = Font.MeasureString(text);
            switch (textOrientation)
            {
                case MenuTextOrientation.CENTERED:
                    return position + (new Vector2(texture.Width, texture.Height) - size) / 2;
                case MenuTextOrientation.RIGHT:
                    return position + new Vector2(texture.Width + 8, (texture.Height - size.Y) / 2);
                case MenuTextOrientation.LEFT:
                    return position - new Vector2(size.X + 8, (size.Y - texture.Height) / 2);
                case MenuTextOrientation.UNDER:
                    return position + new Vector2((texture.Width - size.X) / 2, texture.Height);
                case MenuTextOrientation.ABOVE:
                    return position - new Vector2((size.X - texture.Width) / 2, size.Y);
                default:
                    return position;
            }
        }
    }
}
