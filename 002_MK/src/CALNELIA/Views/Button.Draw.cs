using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Views
{
    /// <summary>
    /// The animated sprite, the choosing and the drawing of a button.
    /// </summary>
    public partial class Button
    {
        private SpriteFont spriteFont;
        private AnimatingSpriteContent sprite;

        public ScreenManager ScreenManager { get; set; }

        /// <summary>
        /// The area the button covers on the screen, for the mouse: its text.
        /// </summary>
        public Rectangle GetBounds()
        {
            Vector2 size = spriteFont == null ? Vector2.Zero : spriteFont.MeasureString(text ?? "");
            return new Rectangle((int)position.X, (int)position.Y, (int)size.X, (int)size.Y);
        }

        /// <summary>
        /// Whether the button is chosen this frame: Ok while it has focus, or a click on it.
        /// </summary>
        private bool isChosen()
        {
            if (!isActive)
                return false;
            if (hasFocus && InputManager.IsActionTriggered(InputManager.Action.Ok))
                return true;
            if (InputManager.WasLMouseClicked && GetBounds().Contains(InputManager.MouseAtLMouseClicked))
            {
                InputManager.TakeLMouseClicked();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Selects the button, plays the selected clip and raises Selected.
        /// </summary>
        public void OnSelect()
        {
            isSelected = true;
            if (sprite != null && selectedName != null)
                sprite.PlayAnimation(selectedName);
            if (Selected != null)
                Selected(this, EventArgs.Empty);
        }

        /// <summary>
        /// Gives the button focus and raises HasFocus.
        /// </summary>
        public void OnFocus()
        {
            hasFocus = true;
            if (HasFocus != null)
                HasFocus(this, EventArgs.Empty);
        }

        /// <summary>
        /// Plays the clip of the button's state and moves it on.
        /// </summary>
        public virtual void Update(GameTime gameTime)
        {
            if (sprite == null)
                return;
            string name = !isActive ? inactiveName : (isSelected || hasFocus) ? selectedName : activeName;
            if (name != null && name != animationName)
            {
                animationName = name;
                sprite.PlayAnimation(name);
            }
            sprite.Update(gameTime);
        }

        /// <summary>
        /// Draws the sprite and the text where TextOrientation puts it.
        /// </summary>
        public virtual void Draw(SpriteBatch spriteBatch, GameTime gameTime)
        {
            if (sprite != null)
                sprite.Draw(spriteBatch, position);

            if (spriteFont == null || String.IsNullOrEmpty(text))
                return;

            Vector2 textPosition = position;
            if (sprite != null && sprite.Texture != null)
            {
                Vector2 size = spriteFont.MeasureString(text);
                Vector2 frame = sprite.FrameSize.ToVector2();
                switch (textOrientation)
                {
                    case ButtonTextOrientation.UNDER:
                        textPosition += new Vector2((frame.X - size.X) / 2, frame.Y);
                        break;
                    case ButtonTextOrientation.RIGHT:
                        textPosition += new Vector2(frame.X + 8, (frame.Y - size.Y) / 2);
                        break;
                    case ButtonTextOrientation.LEFT:
                        textPosition -= new Vector2(size.X + 8, (size.Y - frame.Y) / 2);
                        break;
                    default:
                        textPosition += (frame - size) / 2;
                        break;
                }
            }
            spriteBatch.DrawString(spriteFont, text, textPosition, (isSelected || hasFocus) ? Color.Gold : Color.White);
        }
    }
}
