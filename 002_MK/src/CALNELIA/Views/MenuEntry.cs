using System;
using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using CALNELIA.Managers;
using CALNELIA.Items;
using RALLARIO.Common.Define.Content;
using CALNELIA.Storage;
using CALNELIA.Common;

namespace CALNELIA.Views
{
    public partial class MenuEntry
    {
        #region Types

        /// <summary>
        /// NONE is the default orientation for a new entry.
        /// </summary>
        public enum MenuTextOrientation
        {
            NONE,
            LEFT,
            RIGHT,
            CENTERED,
            UNDER,
            ONTOP,
            ABOVE,
        }
        #endregion

        #region Fields
        /// <summary>
        /// -1 means no id has been assigned.
        /// </summary>
        int _id = -1;
        bool scaleOnSelect;
        bool isActive;
        string text;
        Vector2 position;
        string description;
        Color descriptionColor;
        protected bool isLocked;
        object item;
        protected MenuTextOrientation textOrientation = MenuTextOrientation.NONE;
        /// <summary>
        /// Selected and unselected text are both white by default, so selection shows no color
        /// change until one is set.
        /// </summary>
        protected Color selectedTextColor = Color.White;
        protected Color notSelectedTextColor = Color.White;



        #endregion

        #region Properties

        /// <summary>
        /// $Accessor for the textOrientation
        /// </summary>
        public MenuTextOrientation TextOrientation
        {
            get { return textOrientation; }
            set { textOrientation = value; }
        }
        /// <summary>
        /// $Accessor for the selectedTextColor
        /// </summary>
        public Color SelectedTextColor
        {
            get { return selectedTextColor; }
            set { selectedTextColor = value; }
        }

        /// <summary>
        /// $Accessor for the notSelectedTextColor
        /// </summary>
        public Color NotSelectedTextColor
        {
            get { return notSelectedTextColor; }
            set { notSelectedTextColor = value; }
        }

        /// <summary>
        /// Accessor for the _Id
        /// </summary>
        public int Id
        {
            get { return _id; }
            set { _id = value; }
        }
        /// <summary>
        /// Gets or sets a value determining if the menu entry scales when selected.
        /// </summary>
        public bool ScaleOnSelect
        {
            get { return scaleOnSelect; }
            set { scaleOnSelect = value; }
        }

        /// <summary>
        /// Gets or sets a value determining if the menu entry is active or not.
        /// </summary>
        public bool IsActive
        {
            get { return isActive; }
            set { isActive = value; }
        }

        /// <summary>
        /// Gets or sets a value determining if the menu entry is locked.
        /// </summary>
        public bool IsLocked
        {
            get { return isLocked; }
            set { isLocked = value; }
        }

        /// <summary>
        /// Gets or sets the text of the menu entry.
        /// </summary>
        public String Text
        {
            get { return text; }
            set { text = value; }
        }

        /// <summary>
        /// Accssor for the entries font.
        /// </summary>
        public SpriteFont Font
        {
            get { return spriteFont; }
            set { spriteFont = value; }
        }

        /// <summary>
        /// Accssor for the entries description font.
        /// </summary>
        public SpriteFont DescriptionFont
        {
            get { return descriptionFont; }
            set { descriptionFont = value; }
        }


        public Color DescriptionColor
        {
            get { return descriptionColor; }
            set { descriptionColor = value; }
        }

        /// <summary>
        /// Gets or sets the position at which to draw this menu entry.
        /// </summary>
        public Vector2 Position
        {
            get { return position; }
            set { position = value; }
        }

        /// <summary>
        /// Gets or sets the description of the menu entry.
        /// </summary>
        public String Description
        {
            get { return description; }
            set { description = value; }
        }

        /// <summary>
        /// Accssor for the entries ActiveTexture
        /// </summary>
        public Texture2D ActiveTexture
        {
            get { return activeTexture; }
            set { activeTexture = value; }
        }

        /// <summary>
        /// Accssor for the entries SelectedTexture
        /// </summary>
        public Texture2D SelectedTexture { get; set; }

        /// <summary>
        /// Accssor for the entries InactiveTexture
        /// </summary>
        public Texture2D InactiveTexture { get; set; }

        /// <summary>
        /// Accssor for the entries LockedTexture
        /// </summary>
        public Texture2D LockedTexture { get; set; }

        /// <summary>
        /// Accssor for the assigned item.
        /// </summary>
        public object Item
        {
            // Untyped, so callers must cast to the type they stored.
            get { return item; }
            set { item = value; }
        }

        #endregion

        #region Events

        /// <summary>
        /// EventHandler for the MenuEntry Selected event.
        /// </summary>
        /// <param name="sender">The source of the event</param>
        /// <param name="e">Additional information for the event</param>
        public event System.EventHandler<System.EventArgs> Selected;

        /// <summary>
        /// EventHandler for the MenuEntry HasFocus event.
        /// </summary>
        /// <param name="sender">The source of the event</param>
        /// <param name="e">Additional information for the event</param>
        public event System.EventHandler<System.EventArgs> HasFocus;
        #endregion

        /// <summary>
        /// Updates the menu entry.
        /// </summary>
        /// <param name="screen">The menu screen the entry belongs to.</param>
        /// <param name="isSelected">Determines if the menu entry is selected.</param>
        /// <param name="gameTime">Contains time information about the game.</param>
        public virtual void Update(MenuScreen screen, bool isSelected, GameTime gameTime)
        {
        }

        public virtual int GetHeight(MenuScreen screen)
        {
            // Uses the line spacing of Font, which must be set first or this throws
            // NullReferenceException.
            return Font.LineSpacing;
        }

        #region State Code

        /// <summary>
        /// Loads state of a menu entry
        /// </summary>
        /// <param name="reader"></param>
        public void Load(BinaryReader reader)
        { }

        /// <summary>
        /// Saves state of a menu entry
        /// </summary>
        /// <param name="writer"></param>
        public void Save(BinaryWriter writer)
        { }

        #endregion
    }
}
