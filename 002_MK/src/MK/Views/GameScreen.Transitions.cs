using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using MK.Managers;

namespace MK.Views
{
    /// <summary>
    /// The screen's life on the stack: set up, content, transitions and exit.
    /// </summary>
    public abstract partial class GameScreen
    {
        ScreenManager screenManager;

        /// <summary>
        /// Every screen names itself and subscribes its handlers in Init.
        /// </summary>
        protected GameScreen()
        {
            Init();
        }

        /// <summary>
        /// Sets the screen's name and events; subclasses call InitEvents from here.
        /// </summary>
        protected virtual void Init()
        {
            if (_screenName == null)
                _screenName = GetType().Name;
        }

        /// <summary>
        /// Loads the content of the screen; the screen manager calls it when the screen is added.
        /// </summary>
        public virtual void LoadContent()
        {
        }

        /// <summary>
        /// Moves the transition position one step in the given direction.
        /// </summary>
        /// <returns>true while the transition is still running</returns>
        bool UpdateTransition(GameTime gameTime, TimeSpan time, int direction)
        {
            float transitionDelta;

            if (time == TimeSpan.Zero)
                transitionDelta = 1;
            else
                transitionDelta = (float)(gameTime.ElapsedGameTime.TotalMilliseconds / time.TotalMilliseconds);

            transitionPosition += transitionDelta * direction;

            if (((direction < 0) && (transitionPosition <= 0)) ||
                ((direction > 0) && (transitionPosition >= 1)))
            {
                transitionPosition = MathHelper.Clamp(transitionPosition, 0, 1);
                return false;
            }

            return true;
        }

        /// <summary>
        /// A button of the legend: its picture, the text beside it, and what choosing it does.
        /// </summary>
        protected static ImageButton createLegendButton(string textureName, string text, Vector2 position, EventHandler<EventArgs> selected)
        {
            ImageButton button = new ImageButton();
            button.ActiveTexture = ContentCacheManager.GetHudTexture(textureName);
            button.SelectedTexture = button.ActiveTexture;
            button.InactiveTexture = button.ActiveTexture;
            button.Font = FontManager.GetFont(FontManager.CaptionFontIndex);
            button.Text = text;
            button.TextOffset = new Vector2(button.ActiveTexture.Width + 8, (button.ActiveTexture.Height - button.Font.LineSpacing) / 2);
            button.TextColorNotSelected = FontManager.DisplayColor;
            button.Position = position;
            button.IsActive = true;
            button.Selected += selected;
            return button;
        }

        /// <summary>
        /// The cell the cursor actions move to from the index, in a grid of count cells, columns
        /// a row: left and right within the row, up and down a row, never off the grid.
        /// </summary>
        protected static int moveInGrid(int index, int columns, int count)
        {
            int column = index % columns;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorLeft) && column > 0)
                index--;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorRight) && column < columns - 1 && index + 1 < count)
                index++;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorUp) && index >= columns)
                index -= columns;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorDown) && index + columns < count)
                index += columns;
            return index;
        }

        /// <summary>
        /// Breaks the text at spaces into lines no wider than width in the font given.
        /// </summary>
        protected static List<string> wrap(SpriteFont font, string text, int width)
        {
            List<string> lines = new List<string>();
            string line = "";
            foreach (string word in text.Split(' '))
            {
                string candidate = line.Length == 0 ? word : line + " " + word;
                if (line.Length > 0 && font.MeasureString(candidate).X > width)
                {
                    lines.Add(line);
                    line = word;
                }
                else
                {
                    line = candidate;
                }
            }
            if (line.Length > 0)
                lines.Add(line);
            return lines;
        }

        /// <summary>
        /// Tells the screen to go away. Unlike ScreenManager.RemoveScreen, which removes it at
        /// once, the screen transitions off first; Exiting is raised either way.
        /// </summary>
        public void ExitScreen()
        {
            if (Exiting != null)
                Exiting(this, EventArgs.Empty);

            if (TransitionOffTime == TimeSpan.Zero)
            {
                ScreenManager.RemoveScreen(this);
            }
            else
            {
                isExiting = true;
            }
        }
    }
}
