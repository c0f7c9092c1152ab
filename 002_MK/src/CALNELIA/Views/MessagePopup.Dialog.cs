/*
 * Shows a message in a panel with a Yes/No or OK-only answer row. LoadContent wraps the message
 * and lays out the panel, the lines and the button row below them, because the row's height
 * depends on how many lines the wrap gives. It then builds one entry, or two for YES_NO, whose
 * Selected handlers close the popup and raise Accepted or Cancelled. Draw dims everything beneath,
 * draws the panel and the lines, and leaves the entries to the base menu.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Views
{
    /// <summary>
    /// The popup's entries, its answers and its drawing.
    /// </summary>
    partial class MessagePopup
    {
        /// <summary>
        /// Pixel width the message is wrapped to. The panel drawn in Draw is this plus 80 wide,
        /// which leaves 40 on each side, since the text starts 40 right of the panel.
        /// </summary>
        private const int _MessageWidth = 560;
        private Texture2D aButtonTexture;
        private Texture2D bButtonTexture;
        private Texture2D backgroundTexture;

        /// <summary>
        /// A popup asking the message, answered Yes (A) or No (B).
        /// </summary>
        public MessagePopup(String message)
        {
            this.message = message;
            IsPopup = true;
            TransitionOnTime = TimeSpan.FromSeconds(0.2);
            TransitionOffTime = TimeSpan.FromSeconds(0.2);
        }

        public override void LoadContent()
        {
            SpriteFont font = FontManager.GetFont(FontManager.CaptionFontIndex);
            aButtonTexture = ContentCacheManager.GetHudTexture(aButtonSelectionName);
            bButtonTexture = ContentCacheManager.GetHudTexture(bButtonSelectionName);
            backgroundTexture = ContentCacheManager.GetHudTexture("MenuPanel");

            // The button row sits 30 pixels below the last line. For example, 3 lines at a
            // LineSpacing of 30 put confirmPosition.Y at 220 + 30 + 90 + 30 = 370.
            messageLines = wrap(font, message, _MessageWidth);
            backgroundPosition = new Vector2(320, 220);
            messagePosition = backgroundPosition + new Vector2(40, 30);
            confirmPosition = messagePosition + new Vector2(0, messageLines.Count * font.LineSpacing + 30);
            aButtonPosition = confirmPosition;
            bButtonPosition = confirmPosition + new Vector2(220, 0);

            // OK-only popups label the first entry "OK". Only YES_NO adds a second entry here.
            yesMenuEntry = new MenuEntry(buttonOptions == ButtonOptions.OK ? "OK" : _AButtonText);
            yesMenuEntry.Selected += YesMenuEntrySelected;
            MenuEntries.Add(yesMenuEntry);
            if (buttonOptions == ButtonOptions.YES_NO)
            {
                noMenuEntry = new MenuEntry(_BButtonText);
                noMenuEntry.Selected += NoMenuEntrySelected;
                MenuEntries.Add(noMenuEntry);
            }
            // Styling is applied after the entries are added, so one loop covers both the
            // one-entry and the two-entry popup.
            foreach (MenuEntry entry in MenuEntries)
            {
                entry.Font = font;
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                // RIGHT places each entry's text 8 pixels right of its button texture, centred on
                // it vertically.
                entry.TextOrientation = MenuEntry.MenuTextOrientation.RIGHT;
            }
            yesMenuEntry.ActiveTexture = aButtonTexture;
            yesMenuEntry.Position = aButtonPosition;
            if (noMenuEntry != null)
            {
                noMenuEntry.ActiveTexture = bButtonTexture;
                noMenuEntry.Position = bButtonPosition;
            }
        }


        void YesMenuEntrySelected(object sender, EventArgs e)
        {
            // The popup starts leaving before Accepted is raised, so a screen a handler adds comes
            // after the popup's exit has begun.
            ExitScreen();
            if (Accepted != null)
                Accepted(this, EventArgs.Empty);
        }

        void NoMenuEntrySelected(object sender, EventArgs e)
        {
            // Choosing No goes through OnCancel, so No and Back both raise Cancelled.
            OnCancel();
        }

        /// <summary>
        /// B (Back) answers No; a popup with OK alone is closed the same way.
        /// </summary>
        protected override void OnCancel()
        {
            ExitScreen();
            if (Cancelled != null)
                Cancelled(this, EventArgs.Empty);
        }

        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont font = FontManager.GetFont(FontManager.CaptionFontIndex);
            float alpha = TransitionAlpha / 255f;

            ScreenManager.StartSpriteBatch();
            // The panel texture is stretched over the whole base screen, black at 60% of the fade,
            // to dim the screens underneath. The second draw is the panel itself, tall enough to
            // reach 80 pixels below the button row.
            spriteBatch.Draw(backgroundTexture, new Rectangle(0, 0, (int)ScreenManager.ScreenBaseDimensions.X, (int)ScreenManager.ScreenBaseDimensions.Y), Color.Black * (0.6f * alpha));
            spriteBatch.Draw(backgroundTexture, new Rectangle((int)backgroundPosition.X, (int)backgroundPosition.Y, _MessageWidth + 80,
                (int)(confirmPosition.Y - backgroundPosition.Y) + 80), Color.DarkSlateBlue * alpha);
            Vector2 position = messagePosition;
            foreach (string line in messageLines)
            {
                spriteBatch.DrawString(font, line, position, FontManager.DescriptionColor * alpha);
                position.Y += font.LineSpacing;
            }
            ScreenManager.EndSpriteBatch();

            // The entries are drawn after this batch ends, so they land on top of the panel.
            base.Draw(gameTime);
        }
    }
}
