using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using MK.Common;
using MK.Managers;
using MK.World;
using MK;

namespace MK.Views
{
    /// <summary>
    /// The options screen is brought up over the top of the main menu
    /// screen, and gives the user a chance to configure the game
    /// in various hopefully useful ways.
    /// </summary>

    public class OptionsScreen : MenuScreen
    {
        protected bool _isWaitingForSave;
        protected bool _isWaitingToExit;

        protected bool _isMusicSelected;
        protected bool _isSoundFXSelected;
        protected bool _isFullScreenSelected;
        

        private Vector2 panelPosition;
        private Vector2 themeChoicePosition;


        private int fullScreenId;
        private Vector2 fullscreenPromptPosition;
        private Vector2 musicVolumePromptPosition;
        private Vector2 soundFXVolumePromptPosition;

        private int _selectedEntryIndex;

        protected void HandleBackButton(EventArgs args)
        {
            ReturnToMenu();
        }

        private void MainMenuEntrySelected(object sender, EventArgs e)
        {
            ReturnToMenu();

        }

        private void MusicVolumeEntrySelected(object sender, EventArgs e)
        {
        }

        private void SourceFXVolumeEntrySelected(object sender, EventArgs e)
        {
        }


        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
        }

        protected void AdjustMusicVolume(bool isLouder)
        {
            if (isLouder)
                GameOptionsManager.ChangeMusicVolume(5f / 100f);
            else
                GameOptionsManager.ChangeMusicVolume(-5f / 100f);

        }

        protected void AdjustSoundFXVolume(bool isLouder)
        {
            if (isLouder)
                GameOptionsManager.ChangeEffectsVolume(5f / 100f);
            else
                GameOptionsManager.ChangeEffectsVolume(-5f / 100f);

        }

    }
}
