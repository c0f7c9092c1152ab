/*
 * Drives the challenge selection menu: its layout fields, the updating of its buttons, and its
 * back and restart handling. Update runs the base menu first and then ticks the continue, build
 * and two page buttons, so all four must be non-null by the first update. Back goes straight to
 * the main menu when a save is selected. With no save selected it runs the restart confirmation
 * instead, whose accept handler resets the session, starts a new one and only then returns to the
 * main menu.
 */
#region Using Statements
using System;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using Microsoft.Xna.Framework.Input.Touch;
using MK.Common;
using MK.Items;
using MK.Storage;

#endregion

namespace MK.Views
{
    public partial class ChallengesScreen : MenuScreen
    {
        #region Fields

        private const string MESSAGE_PURCHASE = "Buy this game to play all levels!";

        private const string btnLBText = "Previous Page";
        private const string btnRBText = "Next Page";
        private const string btnAText = "Select";
        private const string btnBText = "Main Menu";
        private const int NumberOfColumns = 6;
        private const int NumberOfRows = 4;
        private const int NumberOfBlobs = 5;
        private const int NUMBER_OF_COLUMNS = 5;
        private const int NUMBER_OF_ROWS = 4;

        private float scale = 1.0f;

        private bool _displayPurchaseMessage = false;
        private bool _isTrialMode = true;


        Vector2 legendPosition;

        ImageButton menuButton;
        Vector2 menuButtonPosition;
        ImageButton continueButton;
        ImageButton buildButton;

        /// <summary>
        /// Static, so every instance shares it and the static property can return it without a
        /// screen reference.
        /// </summary>
        static Vector2 towerSelectionPanelPosition;

        Vector2[] levelPositions;
        Vector2 backgroundPosition;
        Vector2 titlePosition;
        static Vector2 menuPanelPosition;
        Vector2 menuHolderPosition;
        Vector2 pageSelectedPosition;

        bool canPageLeft = true;
        bool canPageRight = true;
        ImageButton pageLeftButton;
        ImageButton pageRightButton;

        int[] blobSelections = new int[NumberOfBlobs]; // 0 is top

        /// <summary>
        /// Starts with no stage chosen: an index of -1, a null stage and the flag false.
        /// </summary>
        protected int _selectedStageIndex = -1;
        protected StageState _selectedStage = null;
        protected bool _isChallengeSelected = false;


        #endregion

        #region Properties
        public static Vector2 TowerSelectionPanelPosition
        {
            get { return ChallengesScreen.towerSelectionPanelPosition; }
        }
        #endregion
        #region Update and Draw

        /// <summary>
        /// Updates the screen and its buttons.
        /// </summary>
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            continueButton.Update(gameTime);
            buildButton.Update(gameTime);
            pageLeftButton.Update(gameTime);
            pageRightButton.Update(gameTime);
        }

        #endregion

        #region Handle Input

        /// <summary>
        ///  Event handler for when the Restart menu entry is selected.
        /// </summary>
        void ConfirmRestartMessageBoxAccepted(Object sender, EventArgs e)
        {
            // Clears the pending-confirmation flag first. The session is reset before a new one
            // starts, and the return to the main menu comes last.
            _isConfirmingRestart = false;
            SessionManager.CurrentSession.ResetSession();
            SessionManager.StartNewSession(ScreenManager);
            ReturnToMainMenu();
        }

        /// <summary>
        /// Event handler for when the Main Menu menu entry is selected.
        /// </summary>
        void MenuButtonSelected(object sender, EventArgs e)
        {
            ReturnToMainMenu();
        }

        protected void HandleBackButton(EventArgs args)
        {
            // With a save selected, Back simply leaves. With none, the main menu is reached only
            // through the restart confirmation's accept handler, after the session has been reset.
            if (!StorageManager.IsNoSaveSelected)
            {
                ReturnToMainMenu();
            }
            else
            {
                HandleRestart(ConfirmRestartMessageBoxAccepted);                
            }
        }

        /// <summary>
        /// Event handler for when a menu entry has focus.
        /// </summary>
        void MenuEntryHasFocus(object sender, EventArgs e)
        {
        }
        #endregion

        /// <summary>
        /// Returns at once in trial mode. Neither path calls base.OnCancel, so the base class's
        /// cancel handling never runs from here.
        /// </summary>
        protected override void OnCancel()
        {
            if (Guide.IsTrialMode)
            {
                return;
            }
        }

        /// <summary>
        /// Event handler for when the Quit menu entry is selected.
        /// </summary>
        void ConfirmExitMessageBoxAccepted(object sender, EventArgs e)
        {
            ExitScreen();
        }


    }
}
