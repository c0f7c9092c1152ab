/*
 * Part of a menu button. It holds text, a position, a font, a sprite, names for its active,
 * inactive and selected states, and any attached item. Text orientation defaults to UNDER.
 * HandleInput calls OnSelect whenever isChosen reports the button chosen. GetHeight gives the
 * font's line spacing, so Font must be set before a screen asks for the height.
 */
using System;
using System.IO;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;
using CALNELIA.Managers;

namespace CALNELIA.Views
{
    public partial class Button
    {
        #region Constants
        /// <summary>
        /// Where the label is drawn relative to the button.
        /// </summary>
        public enum ButtonTextOrientation
        {
            LEFT,
            RIGHT,
            CENTERED,
            UNDER,
            ONTOP
        }
        #endregion

        #region fields
        private int _id;
        private bool isActive;
        private bool isSelected;
        private bool hasFocus;
        private string text;
        private Vector2 position;
        private string description;
        private string animationName;
        private string activeName;
        private string inactiveName;
        private string selectedName;
        private object item;
        /// <summary>
        /// Text sits under the button unless TextOrientation is set.
        /// </summary>
        protected ButtonTextOrientation textOrientation = ButtonTextOrientation.UNDER;

        /// <summary>
        /// Listeners attach here to learn that the button was selected or gained focus.
        /// </summary>
        public event EventHandler<EventArgs> Selected;
        public event EventHandler<EventArgs> HasFocus;
        #endregion

        #region Properties
        public ButtonTextOrientation TextOrientation { get { return textOrientation; } set { textOrientation = value; } }
        public int Id { get { return _id; } set { _id = value; } }
        public bool IsActive { get { return isActive; } set { isActive = value; } }
        public string Text { get { return text; } set { text = value; } }
        public SpriteFont Font { get { return spriteFont; } set { spriteFont = value; } }
        public Vector2 Position { get { return position; } set { position = value; } }
        public string Description { get { return description; } set { description = value; } }
        public string ActiveName { get { return activeName; } set { activeName = value; } }
        public string InactiveName { get { return inactiveName; } set { inactiveName = value; } }
        public string SelectedName { get { return selectedName; } set { selectedName = value; } }
        public AnimatingSpriteContent Sprite { get { return sprite; } set { sprite = value; } }
        /// <summary>
        /// Untyped, so any object can ride along with the button. Readers must cast it back.
        /// </summary>
        public object Item { get { return item; } set { item = value; } }
        #endregion

        /// <summary>
        /// Sets only the screen manager and the text. Font, position, sprite and state names come
        /// later through the properties.
        /// </summary>
        public Button(ScreenManager ScreenManager, string text)
        {
            this.ScreenManager = ScreenManager;
            this.text = text;
        }

        public virtual void HandleInput(GameTime gameTime)
        {
            // Checked on every input pass, so OnSelect runs on each pass where isChosen is true.
            if (isChosen())
                OnSelect();
        }

        /// <summary>
        /// The height of the button is the line spacing of its font.
        /// </summary>
        public virtual int GetHeight(MenuScreen screen)
        {
            // A null Font throws here. For example, a font with a LineSpacing of 24 gives a button
            // height of 24.
            return Font.LineSpacing;
        }

        #region Serialization
        public void Load(BinaryReader reader)
        {
        }
        public void Save(BinaryWriter writer)
        {
        }
        #endregion
    }
}
