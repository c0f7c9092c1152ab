/*
 * The options screen's menu: music volume, effects volume, full screen, music theme and Back, in
 * that order. Choosing a volume entry puts the screen into a mode where HandleInput steps that
 * volume by five points until Ok or Back; the other entries act at once. Every change goes through
 * GameOptionsManager, is saved to the options file straight away, and is shown again by
 * updateEntryTexts, which rebuilds each entry's text from the current options.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using MK.Common;
using MK.Managers;
using MK.World;
using MK;
using MK.Storage;
using RALLARIO.Common.Define.Content;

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

        private static readonly Vector2 _menuPosition = new Vector2(440, 260);
        private MenuEntry musicVolumeEntry;
        private MenuEntry soundFXVolumeEntry;
        private MenuEntry fullScreenEntry;
        private MenuEntry themeEntry;
        private List<ThemeContent> themes;

        public OptionsScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            // A configuration without themes gives an empty list, so the theme entry's lookups
            // still work.
            themes = ScreenManager.Game.Content.Load<GameConfiguration>("Content\\GameConfiguration").Themes ?? new List<ThemeContent>();

            musicVolumeEntry = new MenuEntry("");
            musicVolumeEntry.Selected += MusicVolumeEntrySelected;
            soundFXVolumeEntry = new MenuEntry("");
            soundFXVolumeEntry.Selected += SoundFXVolumeEntrySelected;
            fullScreenEntry = new MenuEntry("");
            fullScreenEntry.Selected += FullScreenEntrySelected;
            // Matches the full screen entry's place: music 0, effects 1, full screen 2.
            fullScreenId = 2;
            themeEntry = new MenuEntry("");
            themeEntry.Selected += ThemeEntrySelected;
            MenuEntry mainMenuEntry = new MenuEntry("Back");
            mainMenuEntry.Selected += MainMenuEntrySelected;

            Vector2 position = _menuPosition;
            // The order of this array is the menu's order, and each entry goes one of its own
            // heights below the last.
            foreach (MenuEntry entry in new MenuEntry[] { musicVolumeEntry, soundFXVolumeEntry, fullScreenEntry, themeEntry, mainMenuEntry })
            {
                entry.Font = FontManager.GetFont(FontManager.HeaderFontIndex);
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.Position = position;
                position.Y += entry.GetHeight(this);
                MenuEntries.Add(entry);
            }
            // Texts are filled only after all entries exist, since updateEntryTexts writes to
            // each.
            updateEntryTexts();
        }

        private void updateEntryTexts()
        {
            GameOptions options = GameOptionsManager.Options;
            // Levels show as whole percents, e.g. 0.35 gives 35%; the entry being adjusted is
            // wrapped in arrows.
            musicVolumeEntry.Text = (_isMusicSelected ? "< Music Volume: " : "Music Volume: ") + (int)Math.Round(options.MusicLevel * 100) + (_isMusicSelected ? "% >" : "%");
            soundFXVolumeEntry.Text = (_isSoundFXSelected ? "< Effects Volume: " : "Effects Volume: ") + (int)Math.Round(options.SoundEffectsLevel * 100) + (_isSoundFXSelected ? "% >" : "%");
            fullScreenEntry.Text = "Full Screen: " + (options.IsFullScreen ? "On" : "Off");
            string themeName = options.GetMusicThemeName();
            ThemeContent theme = themes.Find(t => t.Name == themeName);
            // A saved name with no matching theme is shown as it is, and no name shows None.
            themeEntry.Text = "Music Theme: " + (theme != null ? theme.DisplayName : (String.IsNullOrEmpty(themeName) ? "None" : themeName));
        }

        /// <summary>
        /// While a volume entry is chosen, the cursor actions move that volume; Ok or Back lets it
        /// go. Back elsewhere leaves the screen.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            if (_isMusicSelected || _isSoundFXSelected)
            {
                // If louder and softer both fire in one frame, louder wins.
                bool louder = InputManager.IsActionTriggered(InputManager.Action.CursorRight) || InputManager.IsActionTriggered(InputManager.Action.CursorUp);
                bool softer = InputManager.IsActionTriggered(InputManager.Action.CursorLeft) || InputManager.IsActionTriggered(InputManager.Action.CursorDown);
                if (louder || softer)
                {
                    if (_isMusicSelected)
                        AdjustMusicVolume(louder);
                    else
                        AdjustSoundFXVolume(louder);
                    // The file is written on every step, not when the screen closes.
                    GameOptionsManager.SaveOptions();
                }
                // Leaving the mode on Back does not also leave the screen, since the method
                // returns below.
                if (InputManager.IsActionTriggered(InputManager.Action.Ok) || InputManager.IsActionTriggered(InputManager.Action.Back))
                {
                    _isMusicSelected = false;
                    _isSoundFXSelected = false;
                }
                updateEntryTexts();
                // Returning here keeps base.HandleInput from seeing the cursor actions while a
                // volume is being set.
                return;
            }

            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                HandleBackButton(EventArgs.Empty);
                return;
            }
            base.HandleInput(gameTime);
        }

        private void FullScreenEntrySelected(object sender, EventArgs e)
        {
            // The new value is stored, handed to the game to switch the window, then saved.
            bool isFullScreen = !GameOptionsManager.Options.IsFullScreen;
            GameOptionsManager.Options.SetFullScreen(isFullScreen);
            ((global::MK.MK)ScreenManager.Game).ResetFullScreen(isFullScreen);
            GameOptionsManager.SaveOptions();
            updateEntryTexts();
        }

        /// <summary>
        /// Moves on to the next music theme of the game's configuration.
        /// </summary>
        private void ThemeEntrySelected(object sender, EventArgs e)
        {
            // With no themes the modulo below would divide by zero, so nothing changes.
            if (themes.Count == 0)
                return;
            // A current name not in the list gives -1, so the next pick is the first theme; the
            // last theme wraps to the first, e.g. index 2 of 3 gives 0.
            int index = themes.FindIndex(t => t.Name == GameOptionsManager.Options.GetMusicThemeName());
            GameOptionsManager.Options.SetMusicThemeName(themes[(index + 1) % themes.Count].Name);
            GameOptionsManager.SaveOptions();
            updateEntryTexts();
        }

        protected void HandleBackButton(EventArgs args)
        {
            // Back and the Back entry both end in ReturnToMenu.
            ReturnToMenu();
        }

        private void MainMenuEntrySelected(object sender, EventArgs e)
        {
            ReturnToMenu();

        }

        private void MusicVolumeEntrySelected(object sender, EventArgs e)
        {
            // Only sets the mode and the arrows; the volume itself moves in HandleInput.
            _isMusicSelected = true;
            updateEntryTexts();
        }

        private void SoundFXVolumeEntrySelected(object sender, EventArgs e)
        {
            _isSoundFXSelected = true;
            updateEntryTexts();
        }


        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
        }

        protected void AdjustMusicVolume(bool isLouder)
        {
            // Steps of 0.05; GameOptionsManager rounds to two places and clamps to 0 to 1, so 20
            // steps go from silent to full and more steps stay at 1.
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
