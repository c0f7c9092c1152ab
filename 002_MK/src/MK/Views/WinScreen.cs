#region Using Statements
using System;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.Common;
using MK.Characters;
#endregion

namespace MK.Views
{
    public class WinScreen : MenuScreen
    {
        #region Fields

        private const string _MESSAGE_YOU_WIN = "You Win!";
        private const string _MESSAGE_RESPECT = "Respect...fur realz!";
        private const string _MESSAGE_CONTACT_US_1 = "Send us your brag to";
        private const string _MESSAGE_CONTACT_US_2 = "IWIN@studio.example";

        protected bool _isWaitingForSave = false;
        protected bool _isWaitingToExit = false;

        protected bool _isMusicSelected = false;
        protected bool _isSoundFXSelected = false;
        protected bool _isFullScreenSelected = false;

        Vector2 panelPosition;

        // Next area
        Vector2 themePanelPosition;
        Vector2 themeChoicePosition;

        int fullScreenId;
        Vector2 fullscreenPromptPosition;

        Vector2 musicVolumePromptPosition;

        Vector2 soundFXVolumePromptPosition;

        int _selectedEntryIndex;
        #endregion
        #region Handle Input
        /// <summary>
        /// Handles the Back button from GamePadInput
        /// </summary>
        /// <param name="args"></param>
        protected void HandleBackButton(EventArgs args)
        {
            ReturnToMainMenu();
        }

        void MainMenuEntrySelected(object sender, EventArgs e)
        {
            ReturnToMainMenu();
        }
        #endregion

        #region Update / Draw
        /// <summary>
        /// Updates the screen.
        /// </summary>
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
        }

        /// <summary>
        /// Responds to user input, changing the selected entry and accepting
        /// or cancelling the menu.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {

            // Back is checked before the base input, so it leaves at once and the menu never sees
            // it.
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                ReturnToMainMenu();
                return;
            }

            base.HandleInput(gameTime);
        }
        #endregion
    }
}
