using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Views
{
	/// <summary>
	/// The textures, the choosing and the drawing of an image button.
	/// </summary>
	public partial class ImageButton
	{
		private SpriteFont spriteFont;
		private Texture2D activeTexture;
		private Texture2D inactiveTexture;
		private Texture2D selectedTexture;
		private Texture2D drawTexture;

		/// <summary>
		/// The area the button covers on the screen, for the mouse.
		/// </summary>
		public Rectangle GetBounds()
		{
			Texture2D texture = drawTexture ?? activeTexture ?? inactiveTexture;
			if (texture == null)
				return Rectangle.Empty;
			return new Rectangle((int)position.X, (int)position.Y, texture.Width, texture.Height);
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
		/// Selects the button and raises Selected.
		/// </summary>
		public void OnSelect()
		{
			isSelected = true;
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
		/// Draws the texture Update chose and the text over it at TextOffset.
		/// </summary>
		public virtual void Draw(SpriteBatch spriteBatch, byte alpha)
		{
			if (drawTexture != null)
				spriteBatch.Draw(drawTexture, position, Color.White * (alpha / 255f));

			if (spriteFont != null && !String.IsNullOrEmpty(text))
			{
				Color color = (isSelected || hasFocus) ? textColorSelected : textColorNotSelected;
				spriteBatch.DrawString(spriteFont, text, position + textOffset, color * (alpha / 255f));
			}
		}
	}
}
