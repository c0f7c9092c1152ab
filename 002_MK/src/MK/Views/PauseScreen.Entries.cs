/*
 * The pause screen is a popup menu over the running game, with resume, music volume, effects
 * volume, full screen and main menu entries. LoadContent builds the entries and stacks them
 * downward from a fixed point, and updateEntryTexts rewrites the three changeable labels from the
 * stored options. HandleInput records the frame time first. While a volume entry is held, it sends
 * the cursor actions to that volume and saves the options; otherwise Back goes to the back-button
 * handler and all other input goes to the menu base. Choosing main menu either asks for
 * confirmation when no save is selected, or ends the game and ignores input while a saving screen
 * runs.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;

namespace MK.Views
{
    /// <summary>
    /// The pause screen's entries: resume, the volumes, full screen, and the main menu.
    /// </summary>
    public partial class PauseScreen
    {
        private const string TITLE = "Paused";
        /// <summary>
        /// Top-left of the first entry. The panel sits 40 left of it and 100 above it, so it starts
        /// at (420, 160).
        /// </summary>
        private static readonly Vector2 _menuPosition = new Vector2(460, 260);

        /// <summary>
        /// Kept as fields because updateEntryTexts rewrites their labels later; the resume and main
        /// menu entries keep fixed text and stay local.
        /// </summary>
        private MenuEntry musicVolumeEntry;
        private MenuEntry soundFXVolumeEntry;
        private MenuEntry fullScreenEntry;
        private Texture2D backgroundTexture;

        /// <summary>
        /// The time of the input that chose an entry; the session resumes on it.
        /// </summary>
        private GameTime _gameTime = new GameTime();

        public PauseScreen()
        {
            IsPopup = true;
            // These fade times drive the TransitionAlpha that Draw scales every colour by.
            TransitionOnTime = TimeSpan.FromSeconds(0.2);
            TransitionOffTime = TimeSpan.FromSeconds(0.2);
        }

        public override void LoadContent()
        {
            backgroundTexture = ContentCacheManager.GetHudTexture("MenuPanel");
            panelPosition = _menuPosition - new Vector2(40, 100);

            MenuEntry returnEntry = new MenuEntry("Resume");
            returnEntry.Selected += ReturnEntrySelected;
            // Starts empty; the label is filled by updateEntryTexts once all three changeable
            // entries exist.
            musicVolumeEntry = new MenuEntry("");
            musicVolumeEntry.Selected += MusicVolumeEntrySelected;
            soundFXVolumeEntry = new MenuEntry("");
            soundFXVolumeEntry.Selected += SoundFXVolumeEntrySelected;
            fullScreenEntry = new MenuEntry("");
            fullScreenEntry.Selected += FullscreenEntrySelected;
            MenuEntry mainMenuEntry = new MenuEntry("Main Menu");
            mainMenuEntry.Selected += MainMenuEntrySelected;

            Vector2 position = _menuPosition;
            // The array order is both the top-to-bottom layout and the index order that the menu's
            // cursor selection walks.
            foreach (MenuEntry entry in new MenuEntry[] { returnEntry, musicVolumeEntry, soundFXVolumeEntry, fullScreenEntry, mainMenuEntry })
            {
                entry.Font = FontManager.GetFont(FontManager.HeaderFontIndex);
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.Position = position;
                // Each entry starts below the previous one by that entry's height. The header font
                // is assigned just above, before the height is measured.
                position.Y += entry.GetHeight(this);
                MenuEntries.Add(entry);
            }
            // Must come after all three fields are assigned, since it writes to each of them.
            updateEntryTexts();
        }

        private void updateEntryTexts()
        {
            // With MusicLevel 0.75 and the entry held, this gives "< Music Volume: 75% >". The
            // arrows show that the cursor actions now change this volume.
            musicVolumeEntry.Text = (_isMusicSelected ? "< Music Volume: " : "Music Volume: ")
                + (int)Math.Round(GameOptionsManager.Options.MusicLevel * 100) + (_isMusicSelected ? "% >" : "%");
            soundFXVolumeEntry.Text = (_isSoundFXSelected ? "< Effects Volume: " : "Effects Volume: ")
                + (int)Math.Round(GameOptionsManager.Options.SoundEffectsLevel * 100) + (_isSoundFXSelected ? "% >" : "%");
            fullScreenEntry.Text = "Full Screen: " + (GameOptionsManager.Options.IsFullScreen ? "On" : "Off");
        }

        /// <summary>
        /// While a volume entry is chosen, the cursor actions move that volume and Ok or Back lets
        /// it go; otherwise Back returns to the game and the menu does the rest.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // Stored before any early return, so ReturnToGame resumes the session at the time of
            // the latest input.
            _gameTime = gameTime;
            // Set once the main menu save starts; from then on every input is dropped, so the menu
            // cannot be used again.
            if (_isWaitingForSave)
            {
                return;
            }

            // While a volume is held, input ends in this block and never reaches the menu
            // navigation.
            if (_isMusicSelected || _isSoundFXSelected)
            {
                // Right and Up both mean louder, Left and Down both mean softer. If both
                // directions trigger in one frame, louder is passed on.
                bool louder = InputManager.IsActionTriggered(InputManager.Action.CursorRight) || InputManager.IsActionTriggered(InputManager.Action.CursorUp);
                bool softer = InputManager.IsActionTriggered(InputManager.Action.CursorLeft) || InputManager.IsActionTriggered(InputManager.Action.CursorDown);
                if (louder || softer)
                {
                    if (_isMusicSelected)
                        AdjustMusicVolume(louder);
                    else
                        AdjustSoundFXVolume(louder);
                    // The options are saved on every step, not only when the volume is let go.
                    GameOptionsManager.SaveOptions();
                }
                // Here Back only lets go of the volume; it does not leave the pause screen.
                if (InputManager.IsActionTriggered(InputManager.Action.Ok) || InputManager.IsActionTriggered(InputManager.Action.Back))
                {
                    _isMusicSelected = false;
                    _isSoundFXSelected = false;
                }
                // Runs every frame in this mode, so the arrows disappear as soon as the hold ends.
                updateEntryTexts();
                return;
            }

            // Back is caught before the base menu, which would otherwise route it to OnCancel.
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                HandleBackButton(EventArgs.Empty);
                return;
            }
            base.HandleInput(gameTime);
        }

        /// <summary>
        /// The session goes on from now, and the pause screen goes.
        /// </summary>
        private void ReturnToGame()
        {
            // Resumes from the time of the last input, then removes this screen.
            SessionManager.ContinueSession(_gameTime);
            ExitScreen();
        }

        /// <summary>
        /// Without a save the session is given up (it cannot be kept); otherwise the game ends,
        /// the profile is saved on the saving screen, and the main menu comes once it is.
        /// </summary>
        private void MainMenuEntrySelected(object sender, EventArgs e)
        {
            // Without a save, nothing is ended yet; the accept handler of the confirmation decides
            // what happens.
            if (StorageManager.IsNoSaveSelected)
            {
                MessagePopup confirm = new MessagePopup("Leave the challenge? Without a save it is lost.");
                confirm.Accepted += ConfirmMainMenuNoStorageMessageBoxAccepted;
                ScreenManager.AddScreen(confirm);
                return;
            }

            SessionManager.EndGame();
            // Set before the saving screen is added, so no input can reach the menu while the
            // profile is saved.
            _isWaitingForSave = true;
            ScreenManager.AddScreen(new SavingScreen(true, () =>
            {
                // ShowMainMenu is passed as the completion callback. When the call returns false,
                // ShowMainMenu runs at once with null.
                if (!StorageManager.SaveProfile(SessionManager.Profile, ShowMainMenu))
                {
                    ShowMainMenu(null);
                }
            }));
        }

        /// <summary>
        /// The game, darkened, under the panel of the menu.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont font = FontManager.GetFont(FontManager.HeaderFontIndex);
            // TransitionAlpha runs from 0 to 255. At 127 this is about 0.5, so the overlay's black
            // is about 0.3 opaque.
            float alpha = TransitionAlpha / 255f;
            Vector2 screenSize = ScreenManager.ScreenBaseDimensions;

            ScreenManager.StartSpriteBatch();
            spriteBatch.Draw(backgroundTexture, new Rectangle(0, 0, (int)screenSize.X, (int)screenSize.Y), Color.Black * 0.6f * alpha);
            // Drawn as a fixed 500 by 340 box from the panel corner, tinted over the darkened
            // game.
            spriteBatch.Draw(backgroundTexture, new Rectangle((int)panelPosition.X, (int)panelPosition.Y, 500, 340), Color.SaddleBrown * alpha);
            spriteBatch.DrawString(font, TITLE, panelPosition + new Vector2(40, 24), FontManager.TitleColor * alpha);
            ScreenManager.EndSpriteBatch();

            // The base draws the entries after the panel, so they sit on top of it.
            base.Draw(gameTime);
        }
    }
}
