/*
 * A pause screen that turns menu selections into actions: returning to the game, toggling full
 * screen, and choosing music or sound-effects volume. A full-screen change updates the option,
 * applies it to the game window and saves the options at once. Volume changes in steps of 0.05
 * either way. While a save is pending, a flag stops Update after the base update. The no-storage
 * confirmation resets the session and starts a new one before going to the main menu.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using Microsoft.Xna.Framework.Input;
using MK.Common;
using MK;

namespace MK.Views
{
    /// <summary>
    /// The pause screen comes up over the top of the game play screen.
    /// </summary>
    public partial class PauseScreen : MenuScreen
    {
        private const string MESSAGE_RECONNECT_CONTROLLER = "Please reconnect Controller {0}";

        #region Member Variables
        /// <summary>
        /// While true, Update returns right after the base update; the no-storage confirmation
        /// clears it.
        /// </summary>
        protected bool _isWaitingForSave;
        protected bool _isWaitingToExit;
        protected bool _isMusicSelected;
        protected bool _isSoundFXSelected;
        protected bool _isFullScreenSelected;
        #endregion

        #region Position Variables
        Vector2 panelPosition;
        Vector2 fullscreenPromptPosition;
        Vector2 musicVolumePromptPosition;
        Vector2 soundFXVolumePromptPosition;
        #endregion

        #region SecretCode
        /// <summary>
        /// Input sequence and progress index for a hidden delete action. Both are static, so the
        /// progress is shared across pause screens.
        /// </summary>
        private static InputManager.Action[] _deleteActionSequence;
        private static int _deleteSequenceIndex;
        #endregion

        protected void ShowMainMenu(StorageManagerEventArgs<object> args)
        {
            ReturnToMainMenu();
        }

        protected void HandleBackButton(EventArgs args)
        {
            ReturnToGame();
        }

        void ReturnEntrySelected(object sender, EventArgs e)
        {
            ReturnToGame();
        }

        private void ConfirmMainMenuNoStorageMessageBoxAccepted(object sender, EventArgs e)
        {
            _isWaitingForSave = false;
            // The reset targets the current session, so it must run before StartNewSession
            // replaces the instance.
            SessionManager.CurrentSession.ResetSession();
            SessionManager.StartNewSession(ScreenManager);
            ReturnToMainMenu();
        }

        private void FullscreenEntrySelected(object sender, EventArgs e)
        {
            ToggleFullScreen();
            // Entry texts are rebuilt after each change so the labels show the new setting.
            updateEntryTexts();
        }

        private void HandleHelpScreenContinue(object sender, EventArgs e)
        {
        }



        #region Options



        private void MusicVolumeEntrySelected(object sender, EventArgs e)
        {
            // Selecting a volume entry only sets a flag and refreshes the labels; the volume
            // itself changes through AdjustMusicVolume.
            _isMusicSelected = true;
            updateEntryTexts();
        }

        private void SoundFXVolumeEntrySelected(object sender, EventArgs e)
        {
            _isSoundFXSelected = true;
            updateEntryTexts();
        }
        #endregion


        #region Update and Draw

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            if (_isWaitingForSave == true)
            {
                return;
            }
        }
        #endregion

        #region Adjustments
        /// <summary>
        /// Switches full screen as the options screen does, and keeps the option.
        /// </summary>
        protected void ToggleFullScreen()
        {
            bool isFullScreen = !GameOptionsManager.Options.IsFullScreen;
            GameOptionsManager.Options.SetFullScreen(isFullScreen);
            ((global::MK.MK)ScreenManager.Game).ResetFullScreen(isFullScreen);
            // Saves at once, so the choice persists even if the pause screen is left without any
            // other save.
            GameOptionsManager.SaveOptions();
        }

        protected void AdjustMusicVolume(bool isLouder)
        {
            if (isLouder)
            {
                // Changes the volume in steps of 0.05; any clamping of the result is left to
                // GameOptionsManager.
                GameOptionsManager.ChangeMusicVolume(0.05f);
            }
            else
            {
                GameOptionsManager.ChangeMusicVolume(-0.05f);
            }
        }

        protected void AdjustSoundFXVolume(bool isLouder)
        {
            if (isLouder)
            {
                GameOptionsManager.ChangeEffectsVolume(0.05f);
            }
            else
            {
                GameOptionsManager.ChangeEffectsVolume(-0.05f);
            }
        }

        #endregion



    }
}
