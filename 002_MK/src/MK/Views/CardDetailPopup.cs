/*
 * A popup over the current screen that shows one item's card: name, picture, description, energy
 * cost, durability, recharge time and special description, with a Continue button. LoadContent
 * reads the item and its content once and works out every position in a chain, each row placed
 * from the one above; Draw only paints those stored texts and positions, faded by the transition.
 * Ok or the button raise Selected then Accepted, Back raises Cancelled, and each closes the
 * screen.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Graphics;
using MK.Common;
using MK.Items;
using MK.Characters;
using MK.Managers;
using MK;
using MK.Views;

namespace MK.Views
{
    class CardDetailPopup : GameScreen
    {
        const string _continueButtonText = "Continue";
        const string HEADER_COST = "ぷ⅒歰ㆤ薸⅔侶";
        const string HEADER_DURABILITY = "Durability:";
        const string DURABILITY_EASY = "";
        const string DURABILITY_MEDIUM = "澸";
        const string DURABILITY_HARD = "堅";
        const string DURABILITY_VHARD = "";
        const string ATTACK_VHARD = "";
        const string HEADER_SPEED = "ⅇ㯆+\0戀县ㆤ薸⅔侶";
        string itemSpriteTextureName;
        private string heading;

        string description;
        List<string> descriptionLines;
        ImageButton continueButton;
        object helpContent;
        const string btnAText = "Continue";
        readonly string[] CRAWLER_MESSAGE;
        readonly string CRAWLER_MESSAGE_KARDZ;
        readonly string CRAWLER_MESSAGE_KATZ;

        #region Layout Data

        // Variables for UI Painting Locations
        private Vector2 backgroundPosition;
        Vector2 vanityPanelPosition;
        private bool showHudPanel;
        private ImageButton menuButton;
        private Vector2 menuButtonPosition;
        private static Vector2 towerSelectionPanelPosition;
        private static Vector2 inactiveBuildPanelPosition;
        GameItem gameItem;

        // item power specs
        string energyCostText;
        string levelText;
        string buildCostText;
        Vector2 costPosition;
        Vector2 costHeaderSize;
        Vector2 levelPosition;
        Vector2 levelHeaderSize;
        bool showLevelInfo;
        Vector2 buildCostPosition;
        Vector2 buildCostHeaderSize;
        bool showBuildInfo;
        Vector2 durabilityHeaderSize;
        string durabilityText;
        Vector2 attackHeaderSize;
        string attackText;
        Vector2 movementSpeedHeaderSize;
        string movementSpeedText;
        string speedText;

        // special power text
        string specialDescription;
        List<string> specialDescriptionLines;

        // crawler mutters wisdom from the sidelines
        string crawlerMessage;



        #endregion Layout Data


        #region Graphic Layout Functions


        public static Vector2 TowerSelectionPanelPosition
        {
            get { return towerSelectionPanelPosition; }
        }




        #endregion Graphic Layout Functions

        #region Text Layout Functions

        Vector2 headerPosition;
        Vector2 itemSpritePosition;
        Vector2 descriptionPosition;
        int descriptionWidth;
        Vector2 costHeaderPosition;
        Vector2 levelHeaderPosition;
        Vector2 buildCostHeaderPosition;
        Vector2 durabilityHeaderPosition;
        Vector2 attackHeaderPosition;
        Vector2 movementSpeedHeaderPosition;
        Vector2 specialDescriptionPosition;
        Vector2 crawlerPosition;

        Vector2 closeMessagePosition;
        static string CLOSE_MESSAGE = "XX";

        float scaleFactor;
        #endregion Text Layout Functions

        #region Itemization Legends and Stats
        Vector2 legendPosition;
        #endregion Itemization Legends and Stats

        #region Events

        /// <summary>
        /// Event raised when the menu entry is selected.
        /// </summary>
        public event EventHandler<EventArgs> Accepted;


        /// <summary>
        /// Event raised when the menu entry is cancelled.
        /// </summary>
        public event EventHandler<EventArgs> Cancelled;


        /// <summary>
        /// Event raised when the menu entry is selected.
        /// </summary>
        public event EventHandler<EventArgs> Selected;

        #endregion Events

        #region Show the kard

        /// <summary>
        /// Width of the text area; the panel drawn behind is 80 wider, and the description beside
        /// the picture gets 96 less.
        /// </summary>
        private const int _DescriptionWidth = 520;
        private Texture2D backgroundTexture;
        private Texture2D itemTexture;

        /// <summary>
        /// The kard of the item, over the screen it comes up on.
        /// </summary>
        public CardDetailPopup(GameItem gameItem)
        {
            // Kept for LoadContent, which reads all the card's values from it.
            this.gameItem = gameItem;
            IsPopup = true;
            TransitionOnTime = TimeSpan.FromSeconds(0.2);
            TransitionOffTime = TimeSpan.FromSeconds(0.2);
        }

        /// <summary>
        /// The kard's name, picture and description; what it costs in energy, its durability, and
        /// how long it takes to recharge.
        /// </summary>
        public override void LoadContent()
        {
            RALLARIO.Common.Define.Content.BaseItem kard = gameItem.ItemContent;
            // Fonts are fetched here for measuring and again in Draw for painting.
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            backgroundTexture = ContentCacheManager.GetHudTexture("MenuPanel");
            heading = kard.Name;
            // A missing description becomes empty so the wrapping below has text to work on; the
            // special description is made empty at its wrap instead.
            description = kard.Description ?? "";
            specialDescription = kard.SpecialDescription;
            // Without an item sprite no picture is loaded and Draw leaves its square empty.
            if (kard.ItemSprite != null)
            {
                itemSpriteTextureName = kard.ItemSprite.TextureName;
                itemTexture = ContentCacheManager.GetTexture(itemSpriteTextureName, true);
            }
            energyCostText = TowerManager.GetEnergyCost(kard).ToString();
            // The durability comes from the live item's statistic, the rest from its content.
            ItemStatisticStatus durability = gameItem.GetStatisticStatus(RALLARIO.Common.Define.Content.ItemStatistic.ItemStatisticType.Durability);
            // No durability statistic shows as a dash.
            durabilityText = durability == null ? "-" : durability.Value.ToString();
            RALLARIO.Common.Define.Content.ItemAttributeRange recharge = kard.GetItemAttribute(RALLARIO.Common.Define.Content.ItemAttribute.ItemAttributeType.Rechargeable);
            // The recharge range's minimum is divided by 1000 and given an s, e.g. 2500 gives
            // 2.5s; no recharge attribute gives 0s.
            speedText = (recharge == null ? 0 : recharge.Range.Minimum / 1000f) + "s";

            // Layout starts at (300, 120) and each later position is offset from an earlier one,
            // so moving the background moves everything; the header lands at (340, 150).
            backgroundPosition = new Vector2(300, 120);
            headerPosition = backgroundPosition + new Vector2(40, 30);
            // The picture sits one header line plus 16 below the heading, and the description 96
            // to its right.
            itemSpritePosition = headerPosition + new Vector2(0, headerFont.LineSpacing + 16);
            descriptionPosition = itemSpritePosition + new Vector2(96, 0);
            // Lines wrap gives back for 424 pixels, 520 less the 96 taken by the picture.
            descriptionLines = wrap(descriptionFont, description, _DescriptionWidth - 96);
            specialDescriptionLines = wrap(descriptionFont, specialDescription ?? "", _DescriptionWidth);
            // The stat rows start 120 below the picture's top, clearing the 80-pixel picture, and
            // each next row is one caption line plus 4 lower.
            costHeaderPosition = itemSpritePosition + new Vector2(0, 120);
            costHeaderSize = captionFont.MeasureString(HEADER_COST);
            // Values start 12 pixels after the measured header text, so a longer header pushes its
            // value right.
            costPosition = costHeaderPosition + new Vector2(costHeaderSize.X + 12, 0);
            durabilityHeaderPosition = costHeaderPosition + new Vector2(0, captionFont.LineSpacing + 4);
            durabilityHeaderSize = captionFont.MeasureString(HEADER_DURABILITY);
            movementSpeedHeaderPosition = durabilityHeaderPosition + new Vector2(0, captionFont.LineSpacing + 4);
            movementSpeedHeaderSize = captionFont.MeasureString(HEADER_SPEED);
            // The special description starts one caption line plus 12 below the last stat row.
            specialDescriptionPosition = movementSpeedHeaderPosition + new Vector2(0, captionFont.LineSpacing + 12);
            // The button's row sits 20 below the last special line, e.g. three lines at a line
            // spacing of 20 put it 80 below the special description's start.
            legendPosition = specialDescriptionPosition + new Vector2(0, specialDescriptionLines.Count * descriptionFont.LineSpacing + 20);

            continueButton = new ImageButton();
            // One texture serves all three button states, so the texture does not change with the
            // button's state.
            continueButton.ActiveTexture = ContentCacheManager.GetHudTexture("ButtonABlueUp");
            continueButton.SelectedTexture = continueButton.ActiveTexture;
            continueButton.InactiveTexture = continueButton.ActiveTexture;
            continueButton.Font = captionFont;
            continueButton.Text = btnAText;
            // Caption goes 8 right of the texture, centred on its height, e.g. a 40-high texture
            // and a 24 line spacing give a drop of 8.
            continueButton.TextOffset = new Vector2(continueButton.ActiveTexture.Width + 8, (continueButton.ActiveTexture.Height - captionFont.LineSpacing) / 2);
            continueButton.TextColorNotSelected = FontManager.DisplayColor;
            continueButton.Position = legendPosition;
            continueButton.IsActive = true;
            // The button's selection reaches the same handler as Ok.
            continueButton.Selected += ContinueButtonSelected;
        }


        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            continueButton.Update(gameTime);
        }

        /// <summary>
        /// Ok, or a click on Continue, accepts the kard; Back cancels. Either closes the popup.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            if (InputManager.IsActionTriggered(InputManager.Action.Ok))
            {
                // Returns at once so the button does not also take the same press.
                ContinueButtonSelected(this, EventArgs.Empty);
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                // Cancelled goes out only after ExitScreen, and Selected and Accepted are not
                // raised.
                ExitScreen();
                if (Cancelled != null)
                    Cancelled(this, EventArgs.Empty);
                return;
            }
            // Only reached when neither Ok nor Back fired, so the button sees input just then.
            continueButton.HandleInput(gameTime);
        }

        void ContinueButtonSelected(object sender, EventArgs e)
        {
            // The screen is closed before the handlers run; Selected always comes before Accepted.
            ExitScreen();
            if (Selected != null)
                Selected(this, EventArgs.Empty);
            if (Accepted != null)
                Accepted(this, EventArgs.Empty);
        }

        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            // TransitionAlpha divided by 255 multiplies every colour below, so the popup fades in
            // and out; the button gets TransitionAlpha itself.
            float alpha = TransitionAlpha / 255f;

            ScreenManager.StartSpriteBatch();
            // The whole base screen is dimmed with 60 percent black, the background texture
            // stretched over it.
            spriteBatch.Draw(backgroundTexture, new Rectangle(0, 0, (int)ScreenManager.ScreenBaseDimensions.X, (int)ScreenManager.ScreenBaseDimensions.Y), Color.Black * (0.6f * alpha));
            // The panel is 600 wide and reaches 80 below the button's row, so its height follows
            // the special description's length.
            spriteBatch.Draw(backgroundTexture, new Rectangle((int)backgroundPosition.X, (int)backgroundPosition.Y, _DescriptionWidth + 80,
                (int)(legendPosition.Y - backgroundPosition.Y) + 80), Color.DarkSlateBlue * alpha);
            spriteBatch.DrawString(headerFont, heading, headerPosition, FontManager.TitleColor * alpha);
            if (itemTexture != null)
                spriteBatch.Draw(itemTexture, new Rectangle((int)itemSpritePosition.X, (int)itemSpritePosition.Y, 80, 80), Color.SteelBlue * alpha);
            Vector2 position = descriptionPosition;
            foreach (string line in descriptionLines)
            {
                spriteBatch.DrawString(descriptionFont, line, position, FontManager.DescriptionColor * alpha);
                // Each line goes one line spacing below the previous one.
                position.Y += descriptionFont.LineSpacing;
            }
            spriteBatch.DrawString(captionFont, HEADER_COST, costHeaderPosition, FontManager.CaptionColor * alpha);
            spriteBatch.DrawString(captionFont, energyCostText, costPosition, FontManager.CountColor * alpha);
            spriteBatch.DrawString(captionFont, HEADER_DURABILITY, durabilityHeaderPosition, FontManager.CaptionColor * alpha);
            spriteBatch.DrawString(captionFont, durabilityText, durabilityHeaderPosition + new Vector2(durabilityHeaderSize.X + 12, 0), FontManager.CountColor * alpha);
            spriteBatch.DrawString(captionFont, HEADER_SPEED, movementSpeedHeaderPosition, FontManager.CaptionColor * alpha);
            spriteBatch.DrawString(captionFont, speedText, movementSpeedHeaderPosition + new Vector2(movementSpeedHeaderSize.X + 12, 0), FontManager.CountColor * alpha);
            // The same cursor is reset to lay out the special description.
            position = specialDescriptionPosition;
            foreach (string line in specialDescriptionLines)
            {
                spriteBatch.DrawString(descriptionFont, line, position, FontManager.ModifierColor * alpha);
                position.Y += descriptionFont.LineSpacing;
            }
            continueButton.Draw(spriteBatch, TransitionAlpha);
            ScreenManager.EndSpriteBatch();
        }

        #endregion Show the kard
    }
}
