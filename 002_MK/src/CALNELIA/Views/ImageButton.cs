/*
 * Holds a button's text, colours, font, position, textures, description and an attached object,
 * and picks the texture it draws from its state. HandleInput calls OnSelect whenever isChosen
 * returns true. Update then sets drawTexture from two checks: whether the button is active, and
 * whether it is selected or focused. The selection and focus flags are written only through
 * SetIsSelected and SetHasFocus.
 */
using System;
using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Views
{
	public partial class ImageButton
	{
		#region Fields

		private int _id = 0;
		/// <summary>
		/// Starts false, so Update picks the inactive texture until IsActive is set.
		/// </summary>
		private bool isActive = false;
		/// <summary>
		/// Either this flag or hasFocus being true is enough for the selected texture.
		/// </summary>
		private bool isSelected = false;
		private bool hasFocus = false;
		private string text = "";
		private Vector2 textOffset = Vector2.Zero;
		private Color textColorSelected = Color.White;
		private Color textColorNotSelected = Color.Gray;
		private Vector2 position = Vector2.Zero;
		private string description = null;
		/// <summary>
		/// Typed as object so any entry can ride along with the button; callers must cast it back.
		/// </summary>
		private object item = null; //can be anything (for um, a WorldMap entry)

		#endregion

		#region Properties

		public void SetIsSelected(bool isSelected)
		{
			this.isSelected = isSelected;
		}
		public int Id
		{
			get { return _id; }
			set { _id = value; }
		}
		public bool IsActive
		{
			get { return isActive; }
			set { isActive = value; }
		}
		public string Text
		{
			get { return text; }
			set { text = value; }
		}
		public Vector2 TextOffset
		{
			get { return textOffset; }
			set { textOffset = value; }
		}
		public Color TextColorSelected
		{
			get { return textColorSelected; }
			set { textColorSelected = value; }
		}
		public Color TextColorNotSelected
		{
			get { return textColorNotSelected; }
			set { textColorNotSelected = value; }
		}
		public SpriteFont Font
                {
                    get { return spriteFont; }
                    set { spriteFont = value; }
                }
		public Vector2 Position
		{
			get { return position; }
			set { position = value; }
		}
		public string Description
		{
			get { return description; }
			set { description = value; }
		}
		public Texture2D ActiveTexture
		{
			get { return activeTexture; }
			set { activeTexture = value; }
		}
		public Texture2D InactiveTexture
		{
			get { return inactiveTexture; }
			set { inactiveTexture = value; }
		}
		public Texture2D SelectedTexture
		{
			get { return selectedTexture; }  
			set { selectedTexture = value; }
		}
		public object Item
		{
			get { return item; }
			set { item = value; }
		}
		public void SetHasFocus(bool hasFocus)
		{
			this.hasFocus = hasFocus;
		}
		#endregion

		#region Events and Event Handlers
		public event EventHandler<EventArgs> Selected;
		public event EventHandler<EventArgs> HasFocus;
		#endregion

		#region Methods

		/// <summary>
		/// Handle user input. This method should modify "isSelected" if 
		/// necessary.
		/// </summary>
		/// <param name="gameTime"></param>
		public virtual void HandleInput(GameTime gameTime)
		{
			if (isChosen())
				OnSelect();
		}

		/// <summary>
		/// Update button state and appearance
		/// </summary>
		/// <param name="gameTime"></param>
		public virtual void Update(GameTime gameTime)
		{
			// Inactive wins over selection and focus: with isActive false and isSelected true,
			// drawTexture is still inactiveTexture.
			if (isActive)
			{
				// Active and selected, or active and focused, gives selectedTexture; active with
				// neither flag gives activeTexture.
				if (isSelected || hasFocus)
				{
					drawTexture = selectedTexture;
				}
				else
				{
					drawTexture = activeTexture;
				}
			}
			else
			{
				drawTexture = inactiveTexture;
			}
		}

		/// <summary>
		/// The screen argument is not used; the height is one line of Font, so Font must be set
		/// before this is called.
		/// </summary>
		public virtual int GetHeight(MenuScreen screen)
		{
			return Font.LineSpacing;
		}

		// The following two methods are empty.
		public void Load(BinaryReader reader)
		{
		}

		public void Save(BinaryWriter writer)
		{
		}

		#endregion
	}
}
