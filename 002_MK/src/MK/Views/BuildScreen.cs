/*
 * Shows a grid of up to eighteen ideas that the current challenge can build and the player does
 * not own yet, and lets the player buy one with game coin. LoadContent lays out positions and
 * legend buttons, then loadCards builds the grid from the challenge's buildable items and the
 * profile's inventory. Choosing an idea, by the X action, a mouse click or the X legend button,
 * stores it in chosenIdea and opens a BlueprintPopup. Accepting that popup calls purchase, which
 * charges the coin, adds the idea to the inventory, saves the profile and rebuilds the grid
 * through loadCards. Back clears the static close message and exits the screen.
 */
using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

using MK.Managers;
using RALLARIO.Common.Define.Content;


namespace MK.Views
{
    public class BuildScreen : MenuScreen
    {
        #region Constants

        const string MESSAGE_SAVING = "Saving...please do not disconnect storage devices";
        const string titleText = "R&D Idea Board";
        const string MESSAGE_COMEBACKLATER = "Come back later...";
        const string MESSAGE_COMEBACKLATER_SIG = "   - the R & D guys";

        const string MESSAGE_CHECKING = "Checking for new ideas...";

        /// <summary>
        /// The grid is six columns by three rows, so loadCards stops after 18 ideas; index 7 lands
        /// in column 1 (7 % 6) of row 1 (7 / 6).
        /// </summary>
        const int NumberOfColumns = 6; // of the grid of cardz (master)
        const int NumberOfRows = 3;

        const string btnXText = "Choose";
        const string btnBText = "Back";

        #endregion

        #region Fields

        bool areCardsLoaded;
        /// <summary>
        /// Index of the idea the cursor is on; loadCards clamps it into 0 to count - 1, and it is 0
        /// when there are no ideas.
        /// </summary>
        protected int hasFocusAvailableCard;
        /// <summary>
        /// Index of the idea that choosing and Draw act on. It is -1 when the grid is empty, which
        /// makes ChooseButtonSelected return early and Draw skip the detail panel. HandleInput and
        /// mouse clicks set it together with the focus index.
        /// </summary>
        protected int selectedAvailableCard;

        protected int hasFocusChosenCard;
        protected int selectedChosenCard;

        
        Vector2 savingMessagePosition;
        ImageButton menuButton;
        Vector2 menuButtonPosition;
        ImageButton continueButton;
        ImageButton buildButton;

        /// <summary>
        /// Static, so every BuildScreen shares it; LoadContent sets it to the card holder's
        /// top-left, and TowerSelectionPanelPosition exposes it without an instance.
        /// </summary>
        static Vector2 towerSelectionPanelPosition;
        

        Vector2 backgroundPosition;
        Vector2 titlePosition;
        Vector2 cardHolderPosition;
        Vector2 coinPanelPosition;
        String coinText;
        /// <summary>
        /// Static scale for the ideas, set to 0.75 by LoadContent. loadCards, the mouse hit test
        /// and Draw all size cards as Card.Size times this value, so they have to agree.
        /// </summary>
        static float availableCardScale;

        Vector2 closeMessagePosition;

        /// <summary>
        /// Static text shown when the grid is empty: loadCards sets it to the come-back-later
        /// message or to empty, and OnCancel clears it.
        /// </summary>
        static String CLOSE_MESSAGE;
 
        
        Vector2 legendPosition;



        

        List<Card> availableCards;

        MenuEntry continueMenuEntry;

        #endregion


        #region Properties
        

        public static Vector2 TowerSelectionPanelPosition
        {
            get { return towerSelectionPanelPosition; }
        }

        public IList<Card> AvailableCards
        {
            get { return availableCards; }
        }

        public Card SelectedAvailableCard
        {
            get;
        }

        #endregion


        #region Events

        /// <summary>
        /// Raised by purchase after a successful buy, once the profile has been saved and the grid
        /// rebuilt.
        /// </summary>
        public event EventHandler<EventArgs> InventoryUpdated;
        #endregion



        /// <summary>
        /// Handler for the B legend button, also called by OnCancel; it only starts the screen's
        /// exit.
        /// </summary>
        private void ContinueButtonSelected(object sender, EventArgs e)
        {

            ExitScreen();
            

        }

        private void ItemCancelled(object sender, EventArgs e)
        {
        }

        private void CardHasFocus(object sender, EventArgs e)
        {

            return;
        }

        /// <summary>
        /// Plays the back cue, exits, flushes temporary cached content, then pushes a new main menu
        /// screen.
        /// </summary>
        private void MenuButtonSelected(object sender, EventArgs e)
        {
            AudioManager.PlayCue("GoBack");
            ExitScreen();
            ContentCacheManager.FlushTemp();
            this.ScreenManager.AddScreen(new MainMenuScreen());
        }


        /// <summary>
        /// Leaving clears the shared close message; the next board works it out again.
        /// </summary>
        protected void OnCancel()
        {
            CLOSE_MESSAGE = string.Empty;
            ContinueButtonSelected(this, EventArgs.Empty);
        }

        private const string _CostHeaderText = "R&D Cost: ";
        private const string _CoinHeaderText = "Coin: ";

        private Texture2D selectionTexture;
        private Texture2D xButtonTexture;
        /// <summary>
        /// The idea picked by ChooseButtonSelected. ItemAccepted buys this one, so it has to be set
        /// before the popup's Accepted event fires.
        /// </summary>
        private BaseItem chosenIdea;

        public BuildScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        /// <summary>
        /// The board of the ideas the challenge can build, the player's coin and the legend.
        /// </summary>
        public override void LoadContent()
        {
            ScreenManager.SetLoadingMessage(MESSAGE_CHECKING);
            availableCardScale = 0.75f;
            titlePosition = new Vector2(40, 24);
            coinPanelPosition = new Vector2(900, 24);
            cardHolderPosition = new Vector2(40, 70);
            // The shared panel position follows the card holder, so both start at (40, 70).
            towerSelectionPanelPosition = cardHolderPosition;
            _detailPanelPosition = new Vector2(840, 90);
            closeMessagePosition = new Vector2(80, 200);
            savingMessagePosition = new Vector2(40, 520);
            legendPosition = new Vector2(840, 580);
            // The back button sits 70 pixels below the legend, at (840, 650).
            menuButtonPosition = legendPosition + new Vector2(0, 70);

            selectionTexture = ContentCacheManager.GetHudTexture("TowerSelectionPanel");
            xButtonTexture = ContentCacheManager.GetHudTexture("ButtonXBlueUp");
            // The X legend button opens the blueprint for the selected idea; the B legend button
            // leaves the screen.
            buildButton = createLegendButton("ButtonXBlueUp", btnXText, legendPosition, ChooseButtonSelected);
            continueButton = createLegendButton("ButtonBBlueUp", btnBText, menuButtonPosition, ContinueButtonSelected);
            // Cards are built last, because loadCards uses cardHolderPosition and
            // availableCardScale, which are set above.
            loadCards();
        }

        /// <summary>
        /// The ideas: the kardz the challenge can build that the player does not own yet, at most
        /// a grid full. With none left, the R &amp; D guys say to come back later.
        /// </summary>
        private void loadCards()
        {
            // A profile with no inventory list counts as owning nothing, so every buildable item
            // is a candidate.
            List<string> owned = SessionManager.Profile.Player.InventoryContentNames ?? new List<string>();
            availableCards = new List<Card>();
            foreach (ContentNameCount idea in SessionManager.CurrentSession.CurrentChallenge.ChallengeData.BuildableItems)
            {
                // Stop once the grid holds 18 cards; any later buildable items are not shown.
                if (availableCards.Count == NumberOfColumns * NumberOfRows)
                    break;
                // Skip an idea the player already owns, and also one whose content name equals the
                // Text of a card already added, so a repeated entry yields one card.
                if (owned.Contains(idea.ContentName) || availableCards.Exists(delegate(Card card) { return card.Text == idea.ContentName; }))
                    continue;
                Card ideaCard = TowerManager.CreateCard(ContentCacheManager.GetItemContent(idea.ContentName));
                // The card's slot comes from its index in the list: column index % 6, row index /
                // 6.
                int index = availableCards.Count;
                // Each step adds one scaled card plus a gap, 8 across and 30 down, and Draw writes
                // the cost inside that 30. Index 8 is column 2, row 1, so its offset is (2 ×
                // (Card.Size.X × 0.75 + 8), 1 × (Card.Size.Y × 0.75 + 30)).
                ideaCard.Position = cardHolderPosition + new Vector2(index % NumberOfColumns * (Card.Size.X * availableCardScale + 8),
                    index / NumberOfColumns * (Card.Size.Y * availableCardScale + 30));
                ideaCard.HasFocus += CardHasFocus;
                availableCards.Add(ideaCard);
            }
            CLOSE_MESSAGE = availableCards.Count == 0 ? MESSAGE_COMEBACKLATER : string.Empty;
            // Keeps the cursor in range after a rebuild: a focus of 5 with 3 ideas left becomes 2,
            // and with no ideas it becomes 0.
            hasFocusAvailableCard = Math.Min(hasFocusAvailableCard, Math.Max(0, availableCards.Count - 1));
            // No ideas means no selection (-1); otherwise the selection follows the clamped focus.
            selectedAvailableCard = availableCards.Count == 0 ? -1 : hasFocusAvailableCard;
            // The coin text is cached here, so it only refreshes when the grid is rebuilt, as
            // after a purchase.
            coinText = SessionManager.Profile.Player.GameCoin.ToString();
            areCardsLoaded = true;
        }

        /// <summary>
        /// An idea costs its Value in coin (nothing when it has no Value).
        /// </summary>
        private static int getCost(GameItem item)
        {
            ItemStatisticStatus value = item.GetStatisticStatus(ItemStatistic.ItemStatisticType.Value);
            return value == null ? 0 : value.Value;
        }

        /// <summary>
        /// X on an idea brings up its blueprint, asking whether to build it.
        /// </summary>
        private void ChooseButtonSelected(object sender, EventArgs e)
        {
            // Nothing to choose when the grid is empty and the selection is -1.
            if (selectedAvailableCard < 0)
                return;
            chosenIdea = (BaseItem)availableCards[selectedAvailableCard].Item;
            GameItem item = new GameItem(chosenIdea);
            int cost = getCost(item);
            // The third argument tells the popup whether the cost exceeds the player's coin. The
            // popup opens either way, and purchase checks the coin again.
            BlueprintPopup blueprint = new BlueprintPopup(item, cost, cost > SessionManager.Profile.Player.GameCoin);
            // Accepting runs ItemAccepted, which buys chosenIdea; cancelling runs ItemCancelled.
            blueprint.Accepted += ItemAccepted;
            blueprint.Cancelled += ItemCancelled;
            ScreenManager.AddScreen(blueprint);
        }

        private void ItemAccepted(object sender, EventArgs e)
        {
            purchase(chosenIdea);
        }

        /// <summary>
        /// Builds the idea: the player pays its R&amp;D cost in coin, the kard joins the inventory,
        /// the profile is saved and InventoryUpdated is raised. An idea that costs more coin than
        /// the player has is refused.
        /// </summary>
        private bool purchase(BaseItem idea)
        {
            PlayerState player = SessionManager.Profile.Player;
            // The cost is worked out again from the idea, so the check uses the coin held when the
            // buy is accepted. With 100 coin, a cost of 120 is refused, while a cost of 100 goes
            // through and leaves 0.
            int cost = getCost(new GameItem(idea));
            if (cost > player.GameCoin)
            {
                AudioManager.PlayCue("GoBack");
                return false;
            }
            player.GameCoin -= cost;
            // An inventory list is created on the first purchase when the profile has none.
            if (player.InventoryContentNames == null)
                player.InventoryContentNames = new List<string>();
            player.InventoryContentNames.Add(idea.Name);
            // LoadInventory is called after the name is added, so it sees the new entry.
            player.LoadInventory();
            AudioManager.PlayCue("Continue");
            // The profile is saved only when the storage manager has a current profile.
            if (StorageManager.CurrentProfile != null)
                StorageManager.SaveProfile(StorageManager.CurrentProfile, null);
            // The grid and coin text are rebuilt from the updated inventory and coin before
            // listeners hear of the change.
            loadCards();
            if (InventoryUpdated != null)
                InventoryUpdated(this, EventArgs.Empty);
            return true;
        }

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            // The base update advances the screen transition first; the legend buttons update
            // after it.
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            buildButton.Update(gameTime);
            continueButton.Update(gameTime);
        }

        /// <summary>
        /// The cursor moves over the ideas, X (or a click on one) chooses the one in focus, B goes
        /// back.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // Back is checked first and ends input handling, so a back press never also moves the
            // cursor or chooses.
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                OnCancel();
                return;
            }

            if (availableCards.Count > 0)
            {
                // moveInGrid gets the focus, the six-column width and the card count, and returns
                // the new focus index.
                int focus = moveInGrid(hasFocusAvailableCard, NumberOfColumns, availableCards.Count);
                // Only a real move updates focus and selection together and calls OnFocus on the
                // newly focused card.
                if (focus != hasFocusAvailableCard)
                {
                    hasFocusAvailableCard = focus;
                    selectedAvailableCard = focus;
                    availableCards[focus].OnFocus();
                }
            }

            if (InputManager.WasLMouseClicked)
            {
                // The hit box is one scaled card in size; only its Location changes for each card
                // below.
                Rectangle bounds = new Rectangle(0, 0, (int)(Card.Size.X * availableCardScale), (int)(Card.Size.Y * availableCardScale));
                for (int i = 0; i < availableCards.Count; i++)
                {
                    bounds.Location = availableCards[i].Position.ToPoint();
                    // The first card whose box holds the click wins. The click is taken so it is
                    // not handled again, and that card is focused, selected and chosen at once.
                    if (bounds.Contains(InputManager.MouseAtLMouseClicked))
                    {
                        InputManager.TakeLMouseClicked();
                        hasFocusAvailableCard = i;
                        selectedAvailableCard = i;
                        ChooseButtonSelected(this, EventArgs.Empty);
                        return;
                    }
                }
            }

            // The SelectCard action chooses the selected idea without any mouse hit.
            if (InputManager.IsActionTriggered(InputManager.Action.SelectCard))
            {
                ChooseButtonSelected(this, EventArgs.Empty);
                return;
            }

            // The legend buttons only get input when nothing above has returned.
            buildButton.HandleInput(gameTime);
            continueButton.HandleInput(gameTime);
        }

        /// <summary>
        /// The title and the player's coin, the ideas with their R&amp;D cost, the idea in focus
        /// described, or the R &amp; D guys' note when there is none; the legend.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            SpriteFont detailFont = FontManager.GetFont(FontManager.HudDetailFontIndex);
            // TransitionAlpha is a byte that runs from 255 when fully on down to 0, so this scales
            // colours into 0 to 1. Halfway through a transition, a position of 0.5 gives 127 and
            // an alpha of about 0.498.
            float alpha = TransitionAlpha / 255f;

            ScreenManager.StartSpriteBatch();
            spriteBatch.DrawString(headerFont, titleText, titlePosition, FontManager.TitleColor * alpha);
            spriteBatch.DrawString(captionFont, _CoinHeaderText + coinText, coinPanelPosition, FontManager.CountColor * alpha);
            for (int i = 0; i < availableCards.Count; i++)
            {
                Card card = availableCards[i];
                if (i == selectedAvailableCard)
                {
                    // The gold frame reaches 4 pixels past each edge of the scaled card, so it is
                    // 8 pixels wider and taller.
                    spriteBatch.Draw(selectionTexture, new Rectangle((int)card.Position.X - 4, (int)card.Position.Y - 4,
                        (int)(Card.Size.X * availableCardScale) + 8, (int)(Card.Size.Y * availableCardScale) + 8), Color.Gold * alpha);
                }
                card.Draw(spriteBatch, availableCardScale, i == selectedAvailableCard, gameTime);
                // The cost is drawn 2 pixels under the scaled card, inside the 30-pixel row gap
                // set in loadCards.
                spriteBatch.DrawString(detailFont, _CostHeaderText + getCost(new GameItem((BaseItem)card.Item)),
                    card.Position + new Vector2(0, Card.Size.Y * availableCardScale + 2), FontManager.CountColor * alpha);
            }

            // With no ideas, the close message and its signature replace the detail panel; the
            // signature sits one header line plus 8 pixels lower.
            if (availableCards.Count == 0)
            {
                spriteBatch.DrawString(headerFont, CLOSE_MESSAGE, closeMessagePosition, FontManager.CaptionColor * alpha);
                spriteBatch.DrawString(captionFont, MESSAGE_COMEBACKLATER_SIG, closeMessagePosition + new Vector2(0, headerFont.LineSpacing + 8), FontManager.CaptionColor * alpha);
            }
            else if (selectedAvailableCard >= 0)
            {
                BaseItem idea = (BaseItem)availableCards[selectedAvailableCard].Item;
                spriteBatch.DrawString(headerFont, idea.Name, _detailPanelPosition, FontManager.TitleColor * alpha);
                Vector2 position = _detailPanelPosition + new Vector2(0, headerFont.LineSpacing + 8);
                // A null description draws nothing. The text is wrapped at a width of 400, and
                // each line moves down by the font's line spacing.
                foreach (string line in wrap(descriptionFont, idea.Description ?? "", 400))
                {
                    spriteBatch.DrawString(descriptionFont, line, position, FontManager.DescriptionColor * alpha);
                    position.Y += descriptionFont.LineSpacing;
                }
            }

            // The buttons take the raw byte alpha, not the 0 to 1 value used for the text.
            buildButton.Draw(spriteBatch, TransitionAlpha);
            continueButton.Draw(spriteBatch, TransitionAlpha);
            ScreenManager.EndSpriteBatch();
        }

    }
}
