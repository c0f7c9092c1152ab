using System;
using Microsoft.Xna.Framework;

using MK.Managers;

namespace MK.Views
{
    /// <summary>
    /// The main menu: the hub the other screens are opened from and return to.
    /// </summary>
    public class MainMenuScreen : MenuScreen
    {
        private static readonly Vector2 _menuPosition = new Vector2(560, 300);

        /// <summary>
        /// Set by a screen that returns here leaving choices unsaved.
        /// </summary>
        public bool ShowWarningMessage { get; set; }

        public MainMenuScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            MenuEntry exitMenuEntry = new MenuEntry("Exit");
            exitMenuEntry.Selected += ExitMenuEntrySelected;
            MenuEntries.Add(exitMenuEntry);

            Vector2 position = _menuPosition;
            foreach (MenuEntry entry in MenuEntries)
            {
                entry.Font = FontManager.GetFont(FontManager.HeaderFontIndex);
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.Position = position;
                position.Y += entry.GetHeight(this);
            }
        }

        void ExitMenuEntrySelected(object sender, EventArgs e)
        {
            ScreenManager.Game.Exit();
        }

        /// <summary>
        /// Back on the main menu leaves the game, as Exit does.
        /// </summary>
        protected override void OnCancel()
        {
            ScreenManager.Game.Exit();
        }
    }
}
