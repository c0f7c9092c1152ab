using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;

using MK.Managers;

namespace MK.Views
{
    /// <summary>
    /// The menu's input, drawing and the ways back to the menus.
    /// </summary>
    public abstract partial class MenuScreen
    {
        protected MenuScreen()
        {
            menuEntries = new List<MenuEntry>();
        }

        /// <summary>
        /// Moves the selection with the cursor actions, chooses the selected entry with Ok or a
        /// click on an entry, and cancels with Back.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            if (menuEntries.Count > 0)
            {
                if (InputManager.IsActionTriggered(InputManager.Action.CursorUp))
                    moveSelection(-1);

                if (InputManager.IsActionTriggered(InputManager.Action.CursorDown))
                    moveSelection(1);

                if (InputManager.WasLMouseClicked)
                {
                    for (int i = 0; i < menuEntries.Count; i++)
                    {
                        if (menuEntries[i].Font != null && menuEntries[i].GetBounds().Contains(InputManager.MouseAtLMouseClicked))
                        {
                            InputManager.TakeLMouseClicked();
                            setSelection(i);
                            menuEntries[i].OnSelectEntry();
                            return;
                        }
                    }
                }

                if (InputManager.IsActionTriggered(InputManager.Action.Ok))
                {
                    menuEntries[selectedEntry].OnSelectEntry();
                    return;
                }
            }

            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                OnCancel();
            }
        }

        private void moveSelection(int step)
        {
            setSelection((selectedEntry + step + menuEntries.Count) % menuEntries.Count);
        }

        private void setSelection(int index)
        {
            if (index == selectedEntry)
                return;

            oldSelectedEntry = selectedEntry;
            selectedEntry = index;
            hasFocusEntry = index;
            menuEntries[index].OnFocusEntry();
        }

        /// <summary>
        /// Called when the user cancels the menu: the screen goes away.
        /// </summary>
        protected virtual void OnCancel()
        {
            ExitScreen();
        }

        /// <summary>
        /// Goes back to the screen under this one (the menu it was opened from).
        /// </summary>
        protected void ReturnToMenu()
        {
            ExitScreen();
        }

        /// <summary>
        /// Closes every screen and shows the main menu.
        /// </summary>
        protected void ReturnToMainMenu()
        {
            ScreenManager screenManager = ScreenManager;
            foreach (GameScreen screen in screenManager.GetScreens())
            {
                screenManager.RemoveScreen(screen);
            }
            screenManager.AddScreen(new MainMenuScreen());
        }

        /// <summary>
        /// Asks whether to start over; on Yes the screen's own handler resets the session.
        /// </summary>
        protected void HandleRestart(EventHandler<EventArgs> accepted)
        {
            MessagePopup confirm = new MessagePopup(_MESSAGE_RESTART);
            confirm.Accepted += accepted;
            ScreenManager.AddScreen(confirm);
        }

        private const string _MESSAGE_RESTART = "Start over? Without a save your progress is lost.";

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);

            for (int i = 0; i < menuEntries.Count; i++)
            {
                menuEntries[i].Update(this, IsActive && i == selectedEntry, gameTime);
            }
        }

        public override void Draw(GameTime gameTime)
        {
            ScreenManager.StartSpriteBatch();
            for (int i = 0; i < menuEntries.Count; i++)
            {
                menuEntries[i].Draw(this, IsActive && i == selectedEntry, gameTime);
            }
            ScreenManager.EndSpriteBatch();
        }
    }
}
