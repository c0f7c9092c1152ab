/*
 * Shows a modal popup for one game item, with its name, picture, description, special description
 * and R&D cost, and asks "Build?" with Yes and No entries. The constructor only stores the item,
 * the cost and the lock flag. LoadContent must run before Draw: it reads the item's content, wraps
 * both texts, and places every element relative to the one above it. Yes exits the screen and
 * raises Selected and then Accepted; No and Back both go through OnCancel, which exits and raises
 * Cancelled.
 */
#region Using Statements

using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using MK.Managers;
using MK;
using MK.Items;

using CommonInput = MK.InputManager;
using MK.Common;
using RALLARIO.Common.Define.Content;

#endregion

namespace MK.Views
{
    /// <summary>
    /// Popup screen for purchasing a unit, charm or trap and add to the Building Block Menu.
    /// </summary>
    internal class BlueprintPopup : MenuScreen
    {

        #region Fields

        string aButtonSelectionName = "Yes";
        string bButtonSelectionName = "No";

        Vector2 backgroundPosition;
        Vector2 bButtonPosition;
        Vector2 aButtonPosition;

        GameItem gameItem;

        string heading;
        string details;
        List<String> detailsLines;
        string effect;
        List<String> effectLines;

        string costText;
        int cost;

        /// <summary>
        /// Read only in Draw, where it picks the colour of the cost text.
        /// </summary>
        bool isLocked = true;

        Vector2 itemNamePosition;
        Vector2 itemImagePosition;
        Vector2 itemDetailsPosition;
        Vector2 itemDetailsHeaderPosition;
        Vector2 itemEffectPosition;
        Vector2 itemEffectHeaderPosition;
        Vector2 itemCostHeaderPosition;
        Vector2 itemCostPosition;
        Vector2 confirmPosition;

        Vector2 acceptPosition;
        Vector2 cancelPosition;

        /// <summary>
        /// Width for wrapped text is 560 - 96 = 464. Text starts 136 in from the panel's left edge,
        /// so it ends at 600, inside the 640-wide panel that Draw paints.
        /// </summary>
        int detailLinesWidth;

        MenuEntry yesMenuEntry;
        MenuEntry noMenuEntry;

        private const string _BButtonText = "No";
        private const string _AButtonText = "Yes";
        private const string _ConfirmText = "Build?";
        private const string _DetailsHeaderText = "Details:";
        private const string _EffectHeaderText = "Effect:";
        private const string _RAndDCostHeaderText = "R&D Cost:";
        /// <summary>
        /// Each event is null-checked before it is raised, so none of them needs a subscriber.
        /// </summary>
        public event EventHandler<EventArgs> Accepted;
        public event EventHandler<EventArgs> Cancelled;
        public event EventHandler<EventArgs> Selected;
        #endregion
        private const int _PanelWidth = 560;
        private Texture2D backgroundTexture;
        private Texture2D itemTexture;

        /// <summary>
        /// Asks whether to build the item for its R&amp;D cost; it stays locked while the cost is
        /// more than the player has.
        /// </summary>
        public BlueprintPopup(GameItem gameItem, int cost, bool isLocked)
        {
            this.gameItem = gameItem;
            this.cost = cost;
            this.isLocked = isLocked;
            IsPopup = true;
            TransitionOnTime = TimeSpan.FromSeconds(0.2);
            TransitionOffTime = TimeSpan.FromSeconds(0.2);
        }

        public override void LoadContent()
        {
            BaseItem kard = gameItem.ItemContent;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            backgroundTexture = ContentCacheManager.GetHudTexture("MenuPanel");
            // A missing sprite leaves itemTexture null, and Draw checks for that before drawing
            // the picture.
            if (kard.ItemSprite != null)
                itemTexture = ContentCacheManager.GetTexture(kard.ItemSprite.TextureName, true);

            heading = kard.Name;
            // Null texts become empty strings so wrap always gets a string; the positions below
            // adapt to however many lines wrap returns.
            details = kard.Description ?? "";
            effect = kard.SpecialDescription ?? "";
            costText = cost.ToString();
            detailLinesWidth = _PanelWidth - 96;

            // Positions cascade from this fixed corner. The name sits at (360,150), the picture
            // one header line plus 16 below it, and the details column 96 to the right of the
            // picture.
            backgroundPosition = new Vector2(320, 120);
            itemNamePosition = backgroundPosition + new Vector2(40, 30);
            itemImagePosition = itemNamePosition + new Vector2(0, headerFont.LineSpacing + 16);
            itemDetailsHeaderPosition = itemImagePosition + new Vector2(96, 0);
            itemDetailsPosition = itemDetailsHeaderPosition + new Vector2(0, captionFont.LineSpacing);
            detailsLines = wrap(descriptionFont, details, detailLinesWidth);
            // The effect header goes below whichever is lower: the 96-pixel picture slot or the
            // wrapped details plus 12. Example: picture at y 206, details at y 236 with 3 lines of
            // 24-pixel spacing gives max(302, 236 + 72 + 12 = 320) = 320, so long details push the
            // effect down instead of overlapping.
            itemEffectHeaderPosition = new Vector2(itemDetailsHeaderPosition.X,
                Math.Max(itemImagePosition.Y + 96, itemDetailsPosition.Y + detailsLines.Count * descriptionFont.LineSpacing + 12));
            itemEffectPosition = itemEffectHeaderPosition + new Vector2(0, captionFont.LineSpacing);
            effectLines = wrap(descriptionFont, effect, detailLinesWidth);
            // The cost row returns to the left edge, 16 below the last effect line. Its value sits
            // one label width plus 12 to the right, so it never overlaps the label.
            itemCostHeaderPosition = new Vector2(itemNamePosition.X, itemEffectPosition.Y + effectLines.Count * descriptionFont.LineSpacing + 16);
            itemCostPosition = itemCostHeaderPosition + new Vector2(captionFont.MeasureString(_RAndDCostHeaderText).X + 12, 0);
            confirmPosition = itemCostHeaderPosition + new Vector2(0, captionFont.LineSpacing + 20);
            // Draw sizes the panel from aButtonPosition.Y, so moving the buttons also resizes the
            // panel.
            aButtonPosition = confirmPosition + new Vector2(0, headerFont.LineSpacing + 8);
            bButtonPosition = aButtonPosition + new Vector2(220, 0);
            acceptPosition = aButtonPosition;
            cancelPosition = bButtonPosition;

            // Yes is added before No, then the loop styles both alike before their textures and
            // positions are set.
            yesMenuEntry = new MenuEntry(_AButtonText);
            yesMenuEntry.Selected += YesMenuEntrySelected;
            MenuEntries.Add(yesMenuEntry);
            noMenuEntry = new MenuEntry(_BButtonText);
            noMenuEntry.Selected += NoMenuEntrySelected;
            MenuEntries.Add(noMenuEntry);
            foreach (MenuEntry entry in MenuEntries)
            {
                entry.Font = captionFont;
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.TextOrientation = MenuEntry.MenuTextOrientation.RIGHT;
            }
            yesMenuEntry.ActiveTexture = ContentCacheManager.GetHudTexture("ButtonABlueUp");
            yesMenuEntry.Position = acceptPosition;
            noMenuEntry.ActiveTexture = ContentCacheManager.GetHudTexture("ButtonBBlueUp");
            noMenuEntry.Position = cancelPosition;
        }


        /// <summary>
        /// ExitScreen is called before any event is raised, and Selected is raised before Accepted,
        /// so Selected subscribers always run first.
        /// </summary>
        void YesMenuEntrySelected(object sender, EventArgs e)
        {
            ExitScreen();
            if (Selected != null)
                Selected(this, EventArgs.Empty);
            if (Accepted != null)
                Accepted(this, EventArgs.Empty);
        }

        /// <summary>
        /// No shares the Back path, so both raise Cancelled the same way.
        /// </summary>
        void NoMenuEntrySelected(object sender, EventArgs e)
        {
            OnCancel();
        }

        /// <summary>
        /// B (Back) answers No.
        /// </summary>
        protected override void OnCancel()
        {
            // Does not call base.OnCancel; exiting and raising Cancelled are all that happens.
            ExitScreen();
            if (Cancelled != null)
                Cancelled(this, EventArgs.Empty);
        }

        #region Update and Draw

        /// <summary>
        /// The idea: its name and picture, its details and effect, its R&amp;D cost (in the
        /// restriction colour while locked), and "Build?" with Yes and No.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            // Every colour below is multiplied by this 0–1 factor, so the whole popup fades
            // together.
            float alpha = TransitionAlpha / 255f;

            ScreenManager.StartSpriteBatch();
            // The first draw stretches the panel texture over the full screen in black at 60% of
            // the fade, which dims what lies behind the popup.
            spriteBatch.Draw(backgroundTexture, new Rectangle(0, 0, (int)ScreenManager.ScreenBaseDimensions.X, (int)ScreenManager.ScreenBaseDimensions.Y), Color.Black * (0.6f * alpha));
            // The panel is 640 wide and reaches 80 below the top of the buttons. With the buttons
            // at y 520 it is 520 - 120 + 80 = 480 tall.
            spriteBatch.Draw(backgroundTexture, new Rectangle((int)backgroundPosition.X, (int)backgroundPosition.Y, _PanelWidth + 80,
                (int)(aButtonPosition.Y - backgroundPosition.Y) + 80), Color.DarkSlateBlue * alpha);
            spriteBatch.DrawString(headerFont, heading, itemNamePosition, FontManager.TitleColor * alpha);
            if (itemTexture != null)
                spriteBatch.Draw(itemTexture, new Rectangle((int)itemImagePosition.X, (int)itemImagePosition.Y, 80, 80), Color.SteelBlue * alpha);
            spriteBatch.DrawString(captionFont, _DetailsHeaderText, itemDetailsHeaderPosition, FontManager.CaptionColor * alpha);
            // One running position steps down one description line per wrapped line, matching the
            // spacing LoadContent used to place the next header.
            Vector2 position = itemDetailsPosition;
            foreach (string line in detailsLines)
            {
                spriteBatch.DrawString(descriptionFont, line, position, FontManager.DescriptionColor * alpha);
                position.Y += descriptionFont.LineSpacing;
            }
            spriteBatch.DrawString(captionFont, _EffectHeaderText, itemEffectHeaderPosition, FontManager.CaptionColor * alpha);
            position = itemEffectPosition;
            foreach (string line in effectLines)
            {
                spriteBatch.DrawString(descriptionFont, line, position, FontManager.ModifierColor * alpha);
                position.Y += descriptionFont.LineSpacing;
            }
            spriteBatch.DrawString(captionFont, _RAndDCostHeaderText, itemCostHeaderPosition, FontManager.CaptionColor * alpha);
            spriteBatch.DrawString(captionFont, costText, itemCostPosition, (isLocked ? FontManager.RestrictionColor : FontManager.CountColor) * alpha);
            spriteBatch.DrawString(headerFont, _ConfirmText, confirmPosition, FontManager.HighlightColor * alpha);
            ScreenManager.EndSpriteBatch();

            // base.Draw runs after EndSpriteBatch, so the Yes and No entries draw over the panel.
            base.Draw(gameTime);
        }

        #endregion
    }
}
