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
        /// Set by a screen that returns here leaving choices unsaved: without a save, the menu
        /// warns once, over itself, that the progress is not kept.
        /// </summary>
        public bool ShowWarningMessage { get; set; }

        private const string _WarningMessage = "You are playing without a save: your progress is not kept.";

        public MainMenuScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            MenuEntry playMenuEntry = new MenuEntry("Play");
            playMenuEntry.Selected += PlayMenuEntrySelected;
            MenuEntries.Add(playMenuEntry);

            MenuEntry profilesMenuEntry = new MenuEntry("Profiles");
            profilesMenuEntry.Selected += ProfilesMenuEntrySelected;
            MenuEntries.Add(profilesMenuEntry);

            MenuEntry optionsMenuEntry = new MenuEntry("Options");
            optionsMenuEntry.Selected += OptionsMenuEntrySelected;
            MenuEntries.Add(optionsMenuEntry);

            MenuEntry miniGamesMenuEntry = new MenuEntry("Mini Games");
            miniGamesMenuEntry.Selected += MiniGamesMenuEntrySelected;
            MenuEntries.Add(miniGamesMenuEntry);

            MenuEntry helpMenuEntry = new MenuEntry("Help");
            helpMenuEntry.Selected += HelpMenuEntrySelected;
            MenuEntries.Add(helpMenuEntry);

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

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            if (ShowWarningMessage)
            {
                ShowWarningMessage = false;
                if (StorageManager.IsNoSaveSelected)
                    ScreenManager.AddScreen(new MessagePopup(_WarningMessage, MessagePopup.ButtonOptions.OK));
            }
        }

        /// <summary>
        /// With a profile chosen already, play goes on with it; otherwise a profile is chosen
        /// first, over the menu, which Back on the profiles returns to.
        /// </summary>
        void PlayMenuEntrySelected(object sender, EventArgs e)
        {
            ProfileState profile = StorageManager.CurrentProfile;
            if (profile == null)
            {
                ScreenManager.AddScreen(new ProfilesScreen());
                return;
            }
            ExitScreen();
            SessionManager.StartNewSession(ScreenManager);
            SessionManager.SetProfile(profile);
            profile.Resume();
            ScreenManager.AddScreen(new ChallengesScreen());
        }

        void ProfilesMenuEntrySelected(object sender, EventArgs e)
        {
            ScreenManager.AddScreen(new ProfilesScreen());
        }

        void OptionsMenuEntrySelected(object sender, EventArgs e)
        {
            ScreenManager.AddScreen(new OptionsScreen());
        }

        /// <summary>
        /// The mini games are played in a session of their own, with the profile chosen, if any.
        /// </summary>
        void MiniGamesMenuEntrySelected(object sender, EventArgs e)
        {
            ProfileState profile = StorageManager.CurrentProfile;
            ExitScreen();
            SessionManager.StartNewSession(ScreenManager);
            if (profile != null)
            {
                SessionManager.SetProfile(profile);
                profile.Resume();
            }
            ScreenManager.AddScreen(new MiniGamesScreen());
        }

        void HelpMenuEntrySelected(object sender, EventArgs e)
        {
            ScreenManager.AddScreen(new HelpScreen());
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
