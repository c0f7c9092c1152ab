/*
 * Shows a win panel with congratulation and contact lines over a menu that has a single Main Menu
 * entry. LoadContent must run before Draw: it loads the panel texture and sets the panel position
 * from which both the entry and the text are placed. The Back action, the Main Menu entry and
 * HandleBackButton all lead to ReturnToMainMenu. Draw stacks the text down a running position and
 * then lets the base menu draw its entry over the panel.
 */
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
            // Same result as choosing the entry or triggering the Back action.
            ReturnToMainMenu();
        }

        void MainMenuEntrySelected(object sender, EventArgs e)
        {
            ReturnToMainMenu();
        }
        #endregion

        private Texture2D panelTexture;

        public WinScreen()
        {
            // Half-second transitions in both directions.
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            panelTexture = ContentCacheManager.GetHudTexture("MenuPanel");
            // Corner of the panel. Draw paints it 600x440 from here, so it spans (340,140) to
            // (940,580).
            panelPosition = new Vector2(340, 140);

            MenuEntry mainMenuEntry = new MenuEntry("Main Menu");
            mainMenuEntry.Selected += MainMenuEntrySelected;
            mainMenuEntry.Font = FontManager.GetFont(FontManager.CaptionFontIndex);
            mainMenuEntry.SelectedTextColor = FontManager.MenuSelectedColor;
            mainMenuEntry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
            // The entry lands at (340,140) + (40,360) = (380,500), inside the bottom of that
            // panel.
            mainMenuEntry.Position = panelPosition + new Vector2(40, 360);
            MenuEntries.Add(mainMenuEntry);
        }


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

            // Back is checked before the base handler and returns early, so the same input is not
            // also handled by the menu this frame.
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                ReturnToMainMenu();
                return;
            }

            base.HandleInput(gameTime);
        }

        /// <summary>
        /// The panel with the win, the respect and where to send the brag, over the menu.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            // Divides by 255 to get a 0–1 fade factor that scales every colour drawn below.
            float alpha = TransitionAlpha / 255f;

            ScreenManager.StartSpriteBatch();
            spriteBatch.Draw(panelTexture, new Rectangle((int)panelPosition.X, (int)panelPosition.Y, 600, 440), Color.DarkSlateBlue * alpha);
            // Text starts 40 in from the corner and moves down a running position. With a 40-pixel
            // header line it lands at y 180, then 236 (+40+16), then the first caption line at 316
            // (+40+40), with the second one caption line below that.
            Vector2 position = panelPosition + new Vector2(40, 40);
            spriteBatch.DrawString(headerFont, _MESSAGE_YOU_WIN, position, FontManager.TitleColor * alpha);
            position.Y += headerFont.LineSpacing + 16;
            spriteBatch.DrawString(headerFont, _MESSAGE_RESPECT, position, FontManager.HighlightColor * alpha);
            position.Y += headerFont.LineSpacing + 40;
            spriteBatch.DrawString(captionFont, _MESSAGE_CONTACT_US_1, position, FontManager.CaptionColor * alpha);
            position.Y += captionFont.LineSpacing;
            spriteBatch.DrawString(captionFont, _MESSAGE_CONTACT_US_2, position, FontManager.CaptionColor * alpha);
            ScreenManager.EndSpriteBatch();

            // Called after the batch ends, so the Main Menu entry draws over the panel.
            base.Draw(gameTime);
        }
        #endregion
    }
}
