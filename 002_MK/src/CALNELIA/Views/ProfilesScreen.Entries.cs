/*
 * Lists the saved profiles as menu entries and acts on the choice. Picking a profile or Play
 * Without Saving makes it the current profile, starts a session and moves to the challenges
 * screen. New Profile switches the screen into typing a name until A or B. X asks through a
 * MessagePopup before deleting a profile, then rebuilds the list. loadProfiles is where the
 * entries are built and rebuilt. The _isWaitingForName flag decides both where HandleInput sends
 * the keys and whether Draw shows the typing prompt.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.Common;
using CALNELIA.Storage;

namespace CALNELIA.Views
{
    /// <summary>
    /// The saved profiles: pick one, make one by typing a name, delete one, or play without
    /// saving.
    /// </summary>
    public partial class ProfilesScreen
    {
        private const string _NewProfileText = "New Profile";
        private const string _NoSaveText = "Play Without Saving";
        private const string _EnterNameText = "Type a name, then press (A):";
        /// <summary>
        /// {0} is filled with the profile's name when X asks to delete it.
        /// </summary>
        private const string _DeleteMessage = "Delete the profile {0}?";
        private const string _FullMessage = "There is no room for another profile. Delete one first.";
        /// <summary>
        /// Top-left of the first entry. Each following entry goes below the one before it by that
        /// entry's height.
        /// </summary>
        private static readonly Vector2 _menuPosition = new Vector2(440, 200);

        private List<ProfileState> profiles = new List<ProfileState>();
        private MenuEntry newProfileEntry;
        private Texture2D aButtonTexture;
        private Texture2D bButtonTexture;
        private Texture2D xButtonTexture;

        public ProfilesScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            aButtonTexture = ContentCacheManager.GetHudTexture(aButtonSelectionName);
            bButtonTexture = ContentCacheManager.GetHudTexture(bButtonSelectionName);
            xButtonTexture = ContentCacheManager.GetHudTexture(xButtonSelectionName);
            // The legend runs along one row, with the B button 220 and the X button 480 to the
            // right of A, and each label 72 right and 20 down from its button. For example, A is
            // drawn at (300, 620) and its label at (372, 640).
            legendPosition = new Vector2(300, 620);
            aButtonPosition = legendPosition;
            aButtonTextPosition = aButtonPosition + new Vector2(72, 20);
            bButtonPosition = legendPosition + new Vector2(220, 0);
            bButtonTextPosition = bButtonPosition + new Vector2(72, 20);
            xButtonPosition = legendPosition + new Vector2(480, 0);
            xButtonTextPosition = xButtonPosition + new Vector2(72, 20);
            promptPanelPosition = new Vector2(440, 520);
            loadProfiles();
        }

        /// <summary>
        /// One entry a saved profile, then New Profile while there is room, then Play Without
        /// Saving.
        /// </summary>
        private void loadProfiles()
        {
            profiles = StorageManager.GetSavedProfiles();
            // The entries and the selection are reset on every build, so a rebuild after a delete
            // never leaves selectedEntry past the end of the list.
            menuEntries.Clear();
            selectedEntry = 0;
            foreach (ProfileState profile in profiles)
            {
                MenuEntry entry = new MenuEntry(profile.ProfileName);
                // Item carries the profile. Profile entries are told apart from New Profile and
                // Play Without Saving by it, both in deleteSelectedProfile and in Draw.
                entry.Item = profile;
                entry.Selected += ProfileEntrySelected;
                menuEntries.Add(entry);
            }
            // New Profile is always created and wired, but listed only while there is room. For
            // example, with a maximum of 3 and 3 saved, the menu is the three profiles and Play
            // Without Saving.
            newProfileEntry = new MenuEntry(_NewProfileText);
            newProfileEntry.Selected += NewProfileEntrySelected;
            if (profiles.Count < StorageManager.MaximumSavedProfiles)
                menuEntries.Add(newProfileEntry);
            MenuEntry noSaveEntry = new MenuEntry(_NoSaveText);
            noSaveEntry.Selected += NoSaveEntrySelected;
            menuEntries.Add(noSaveEntry);

            Vector2 position = _menuPosition;
            foreach (MenuEntry entry in menuEntries)
            {
                entry.Font = FontManager.GetFont(FontManager.HeaderFontIndex);
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.Position = position;
                // Entries stack downward by each entry's own height, starting at _menuPosition.
                position.Y += entry.GetHeight(this);
            }
            _isWaitingForProfiles = false;
        }

        void ProfileEntrySelected(object sender, EventArgs e)
        {
            // The sender is the entry that was chosen, and its Item is the ProfileState attached
            // in loadProfiles.
            selectedProfile = (ProfileState)((MenuEntry)sender).Item;
            StorageManager.IsNoSaveSelected = false;
            StorageManager.SetCurrentProfile(selectedProfile);
            _isProfileSelected = true;
            LoadChallengeScreen();
        }

        void NewProfileEntrySelected(object sender, EventArgs e)
        {
            // The screen stays put: text input starts and the flags switch HandleInput and Draw
            // over to name entry.
            _creatingNewProfile = true;
            _isWaitingForName = true;
            _hasNameBeenEntered = false;
            InputManager.StartTextInput();
        }

        void NoSaveEntrySelected(object sender, EventArgs e)
        {
            // Playing without saving uses a fresh profile that is marked IsNoSaveSelected, then
            // takes the same path as a saved profile.
            selectedProfile = new ProfileState();
            selectedProfile.SetProfileName("");
            StorageManager.IsNoSaveSelected = true;
            StorageManager.SetCurrentProfile(selectedProfile);
            _isProfileSelected = true;
            LoadChallengeScreen();
        }

        /// <summary>
        /// Makes the profile chosen the session's and goes on to the challenges.
        /// </summary>
        private void LoadChallengeScreen()
        {
            // The session is started before the profile is set on it and resumed. The screen is
            // then swapped for the challenges screen.
            SessionManager.StartNewSession(ScreenManager);
            SessionManager.SetProfile(selectedProfile);
            selectedProfile.Resume();
            ExitScreen();
            ScreenManager.AddScreen(new ChallengesScreen());
        }

        /// <summary>
        /// A new profile with the name typed, saved at once; with the profiles full, a message.
        /// </summary>
        private void createProfile(string name)
        {
            ProfileState profile = new ProfileState();
            profile.SetProfileName(name);
            // The typed name becomes both the profile's name and its player's name.
            profile.Player.PlayerName = name;
            StorageManager.IsNoSaveSelected = false;
            selectedProfile = profile;
            StorageManager.SetCurrentProfile(profile);
            // On a false return the profile just made current is withdrawn, and an OK-only popup
            // shows _FullMessage. On success HandleLoadForChallenge is handed to the save.
            if (!StorageManager.SaveProfile(profile, HandleLoadForChallenge))
            {
                selectedProfile = null;
                StorageManager.SetCurrentProfile(null);
                ScreenManager.AddScreen(new MessagePopup(_FullMessage, MessagePopup.ButtonOptions.OK));
            }
        }

        private void deleteSelectedProfile()
        {
            // New Profile and Play Without Saving have no ProfileState Item, so X on them does
            // nothing.
            ProfileState profile = menuEntries[selectedEntry].Item as ProfileState;
            if (profile == null)
                return;
            MessagePopup confirm = new MessagePopup(String.Format(_DeleteMessage, profile.ProfileName));
            // Deletion waits for Yes in the popup. The lambda holds this profile, so the one
            // selected when X was pressed is deleted, and the rebuild puts the selection back at
            // 0.
            confirm.Accepted += (sender, args) =>
            {
                StorageManager.DeleteProfile(profile);
                loadProfiles();
            };
            ScreenManager.AddScreen(confirm);
        }

        /// <summary>
        /// While a name is typed: A makes the profile, B gives up. Otherwise X deletes the
        /// selected profile, B goes back, and the menu does the rest.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // While a name is typed, the branch below always returns, so no key reaches the menu
            // or the X and B handling.
            if (_isWaitingForName)
            {
                if (InputManager.IsActionTriggered(InputManager.Action.Ok))
                {
                    // The name is trimmed first, so "  Ann " becomes "Ann". An empty or all-space
                    // name leaves text input open and waiting.
                    string name = InputManager.CurrentTextInput.Trim();
                    if (name.Length == 0)
                        return;
                    // Text input is closed and the flags cleared before the profile is made, so a
                    // popup that createProfile may show opens over the ordinary menu.
                    InputManager.EndTextInput();
                    _isWaitingForName = false;
                    _hasNameBeenEntered = true;
                    _creatingNewProfile = false;
                    createProfile(name);
                }
                else if (InputManager.IsActionTriggered(InputManager.Action.Back))
                {
                    // Back abandons the name and creates nothing, and the menu takes input again
                    // from the next frame.
                    InputManager.EndTextInput();
                    _isWaitingForName = false;
                    _creatingNewProfile = false;
                }
                return;
            }

            // Delete and Back each return, so at most one of them acts in a frame and the menu
            // gets no input that frame.
            if (InputManager.IsActionTriggered(InputManager.Action.Delete))
            {
                deleteSelectedProfile();
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                HandleBackButton(EventArgs.Empty);
                return;
            }
            base.HandleInput(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            // The base menu draws the entries first, and the prompt and legend are drawn over
            // them.
            base.Draw(gameTime);

            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont font = FontManager.GetFont(FontManager.CaptionFontIndex);
            float alpha = TransitionAlpha / 255f;
            // The X label is empty unless the selected entry is a profile. An empty label hides
            // the X button in the legend below.
            btnXText = (menuEntries.Count > 0 && menuEntries[selectedEntry].Item is ProfileState) ? _XButtonText : "";

            ScreenManager.StartSpriteBatch();
            if (_isWaitingForName)
            {
                spriteBatch.DrawString(font, _EnterNameText, promptPanelPosition, FontManager.CaptionColor * alpha);
                // The typed text is drawn one line below the prompt, with "_" appended as a
                // cursor.
                spriteBatch.DrawString(FontManager.GetFont(FontManager.HeaderFontIndex), InputManager.CurrentTextInput + "_",
                    promptPanelPosition + new Vector2(0, font.LineSpacing), FontManager.HighlightColor * alpha);
            }
            spriteBatch.Draw(aButtonTexture, aButtonPosition, Color.White * alpha);
            // While a name is typed, the A label changes to _AButtonText. Once a profile has been
            // picked, the B label changes to _BButtonText.
            spriteBatch.DrawString(font, _isWaitingForName ? _AButtonText : btnAText, aButtonTextPosition, FontManager.DisplayColor * alpha);
            spriteBatch.Draw(bButtonTexture, bButtonPosition, Color.White * alpha);
            spriteBatch.DrawString(font, _isProfileSelected ? _BButtonText : btnBText, bButtonTextPosition, FontManager.DisplayColor * alpha);
            if (btnXText.Length > 0 && !_isWaitingForName)
            {
                spriteBatch.Draw(xButtonTexture, xButtonPosition, Color.White * alpha);
                spriteBatch.DrawString(font, btnXText, xButtonTextPosition, FontManager.DisplayColor * alpha);
            }
            ScreenManager.EndSpriteBatch();
        }
    }
}
