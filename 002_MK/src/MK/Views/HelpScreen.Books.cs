/*
 * Shows two books of help cards built from the KatzAndKardz content and lets the player browse
 * them. LoadContent reads the data, builds the Katz and Kardz grids and the four legend buttons,
 * then opens the Katz book. HandleInput turns LB, RB, the cursor, A, B and mouse clicks into
 * OpenKatz, KardzMenuEntrySelected, OnSelectCard or MenuButtonSelected. Three pieces of shared
 * state drive everything: isKatzOpen picks the card list, column count and detail rows;
 * selectedAvailableCard is the grid focus; a non-null helpCard is the card shown large. Draw only
 * reads that state.
 */
using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// The two books of the help: LB opens "Katz Info", RB "Kardz Info", each a grid of cards
    /// made from the KatzAndKardz data. A shows the card in focus with its details under the
    /// screen's prompts; B puts the card away, or with none shown goes back.
    /// </summary>
    public partial class HelpScreen
    {
        #region Fields
        /// <summary>
        /// Asset loaded through the game's content manager as the KatzAndKardz data that both card
        /// lists are built from.
        /// </summary>
        private const string _HelpContentName = "Content\\Help\\KatzAndKardz";

        /// <summary>
        /// Drawn tinted black at 60% of the transition alpha behind the shown card, so the grid
        /// beside it stays visible.
        /// </summary>
        private Texture2D fadeTexture;
        private Texture2D bookKardz;
        private Texture2D bookKatz;
        private Texture2D backgroundTexture;
        private Texture2D itemBackground;
        private Texture2D towerSelectionPanel;
        /// <summary>
        /// Sprite of the card last shown; OnSelectCard sets it and fills its Texture, and Draw
        /// skips it while it or its texture is null.
        /// </summary>
        private AnimatingSpriteContent itemSprite;
        #endregion

        #region Initialization
        /// <summary>
        /// The base constructor has already run Init by the time this body runs. With a non-zero
        /// TransitionOffTime, ExitScreen marks the screen as exiting instead of removing it at
        /// once. At 0.5 s, a 60 fps frame of about 16.7 ms moves the transition by 16.7 / 500,
        /// about 0.033, so a full fade takes about 30 frames.
        /// </summary>
        public HelpScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        /// <summary>
        /// Positions and scales are set here rather than in the constructor, because createHelpCard
        /// reads availableCardScale and the card origins while the lists are built below.
        /// </summary>
        public override void LoadContent()
        {
            // Needs ScreenManager, so it only works once the screen has been added.
            helpInfo = ScreenManager.Game.Content.Load<KatzAndKardz>(_HelpContentName);

            fadeTexture = ContentCacheManager.GetHudTexture("MenuPanel");
            bookKatz = ContentCacheManager.GetHudTexture("BookKatz");
            bookKardz = ContentCacheManager.GetHudTexture("BookKardz");
            itemBackground = ContentCacheManager.GetHudTexture("ItemBackground");
            towerSelectionPanel = ContentCacheManager.GetHudTexture("TowerSelectionPanel");

            // Grid cards are drawn at half of Card.Size; the shown card is drawn at full size.
            availableCardScale = 0.5f;
            helpCardScale = 1f;
            // Sprites are drawn at 64 × 2 = 128 pixels square.
            scaleFactor = 2f;
            backgroundPosition = new Vector2(20, 70);
            katzHeaderPosition = new Vector2(40, 20);
            kardzHeaderPosition = new Vector2(300, 20);
            katzCardHolderPosition = new Vector2(40, 90);
            // Both books share one grid origin and one help-card position, which is why Draw
            // frames the overlay from katzHelpCardPosition whichever book is open.
            kardzCardHolderPosition = katzCardHolderPosition;
            katzHelpCardPosition = new Vector2(560, 90);
            kardzHelpCardPosition = katzHelpCardPosition;
            itemBackgroundPosition = new Vector2(720, 90);
            // 16 + 128 + 16 = 160, so the 128-pixel sprite sits centred in the 160-pixel item
            // background.
            itemSpritePosition = itemBackgroundPosition + new Vector2(16, 16);
            descriptionPosition = new Vector2(560, 270);
            legendPosition = new Vector2(560, 620);
            menuButtonPosition = legendPosition + new Vector2(200, 0);

            // Each button shows its texture with the text 8 pixels to its right. Its Selected
            // handler is the same method the matching keyboard or pad action calls in HandleInput,
            // so clicking a button and pressing its key behave alike.
            katzButton = createLegendButton("ButtonLBBlueUp", btnLBText, katzHeaderPosition, KatzMenuEntrySelected);
            kardzButton = createLegendButton("ButtonRBBlueUp", btnRBText, kardzHeaderPosition, KardzMenuEntrySelected);
            continueButton = createLegendButton("ButtonABlueUp", btnAText, legendPosition, SelectButtonSelected);
            menuButton = createLegendButton("ButtonBBlueUp", btnBText, menuButtonPosition, MenuButtonSelected);

            availableKatz = new List<Card>();
            foreach (KatzHelp katz in helpInfo.KatzHelpItems)
            {
                // Items beyond columns × rows are dropped, so each grid never overflows its
                // layout.
                if (availableKatz.Count == NumberOfKatzColumns * NumberOfKatzRows)
                    break;
                // availableKatz.Count is the index of the new card, so cards fill rows left to
                // right before moving down.
                availableKatz.Add(createHelpCard(katz.Name, katz.CardTextureName, katz, katzCardHolderPosition, availableKatz.Count, NumberOfKatzColumns));
            }
            availableCards = new List<Card>();
            foreach (KardzHelp kard in helpInfo.KardzHelpItems)
            {
                if (availableCards.Count == NumberOfCardColumns * NumberOfCardRows)
                    break;
                availableCards.Add(createHelpCard(kard.Name, kard.CardTextureName, kard, kardzCardHolderPosition, availableCards.Count, NumberOfCardColumns));
            }
            // Set only after both lists exist.
            areCardsLoaded = true;

            // -1 means no card has been chosen yet; OpenKatz turns it into focus on the first card
            // without showing any card.
            selectedAvailableCard = -1;
            OpenKatz();
        }

        /// <summary>
        /// The help item is stored in card.Item so OnSelectCard and Draw can cast it back to
        /// KatzHelp or KardzHelp according to the open book. Example: with 4 columns, index 5 is
        /// column 5 % 4 = 1 and row 5 / 4 = 1. It sits one half-card width plus 6 pixels right of
        /// origin and one half-card height plus 6 pixels below it.
        /// </summary>
        private Card createHelpCard(string name, string textureName, object help, Vector2 origin, int index, int columns)
        {
            Card card = new Card(name, "");
            card.Font = FontManager.GetFont(FontManager.HudDetailFontIndex);
            card.SetCanSelectTexture(textureName);
            card.SetCannotSelectTexture(textureName);
            card.CanSelect = true;
            card.Item = help;
            card.Position = origin + new Vector2(index % columns * (Card.Size.X * availableCardScale + 6), index / columns * (Card.Size.Y * availableCardScale + 6));
            return card;
        }
        #endregion

        #region Books and Cards
        void OpenKatz()
        {
            // If the Katz book is already open there is nothing to do; the Kardz book or a closed
            // book falls through and switches to Katz.
            if (isKatzOpen && isOpen)
            {
                //close it do nothing
            }
            else
            {
                // Clears the shown card first; if a card index was already chosen, it is reopened
                // from the Katz list at the same index.
                helpCard = null;
                backgroundTexture = bookKatz;
                isKatzOpen = true;
                isOpen = true;
                if (selectedAvailableCard >= 0)
                {
                    OnSelectCard(selectedAvailableCard);
                }
                else
                {
                    selectedAvailableCard = 0;
                }
            }
        }

        /// <summary>
        /// The card of that index in the open book comes up with its details and its sprite.
        /// </summary>
        private void OnSelectCard(int index)
        {
            // The same index means a card in whichever book is open, so isKatzOpen must already be
            // set before this is called.
            List<Card> cards = isKatzOpen ? availableKatz : availableCards;
            selectedAvailableCard = index;
            // Focus and selection are both moved to the card, so the grid frame follows a card
            // chosen by click.
            hasFocusAvailableCard = index;
            helpCard = cards[index];
            itemSprite = isKatzOpen ? ((KatzHelp)helpCard.Item).Sprite : ((KardzHelp)helpCard.Item).Sprite;
            // Loads the sprite's texture by name on demand, since the help data carries only the
            // name.
            if (itemSprite != null)
                itemSprite.Texture = ContentCacheManager.GetTexture(itemSprite.TextureName, true);
            // Signals that a card came up. MenuButtonSelected raises the matching
            // CardPopupCancelled when the card is put away.
            CardPopupAccepted(this, EventArgs.Empty);
        }

        private void SelectButtonSelected(object sender, EventArgs e)
        {
            // Math.Max maps the -1 "nothing chosen" state to the first card.
            OnSelectCard(Math.Max(0, selectedAvailableCard));
        }

        private void MenuButtonSelected(object sender, EventArgs e)
        {
            // B has two stages: with a card shown it only puts the card away and raises
            // CardPopupCancelled. With none shown it plays the GoBack cue and leaves through
            // OnContinue.
            if (helpCard != null)
            {
                helpCard = null;
                CardPopupCancelled(this, EventArgs.Empty);
                return;
            }
            AudioManager.PlayCue("GoBack");
            OnContinue(string.Empty);
        }
        #endregion

        #region Update
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            katzButton.Update(gameTime);
            kardzButton.Update(gameTime);
            continueButton.Update(gameTime);
            menuButton.Update(gameTime);
        }
        #endregion

        #region Handle Input
        /// <summary>
        /// LB and RB open the books, the cursor moves over the open book's cards, A (or a click
        /// on a card) shows the card, B puts it away or goes back.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // Back, PageLeft and PageRight each return at once, so a frame acts on at most one of
            // them and the grid does not also move in that frame.
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                MenuButtonSelected(this, EventArgs.Empty);
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.PageLeft))
            {
                KatzMenuEntrySelected(this, EventArgs.Empty);
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.PageRight))
            {
                KardzMenuEntrySelected(this, EventArgs.Empty);
                return;
            }

            List<Card> cards = isKatzOpen ? availableKatz : availableCards;
            int columns = isKatzOpen ? NumberOfKatzColumns : NumberOfCardColumns;
            if (cards.Count > 0)
            {
                // moveInGrid keeps focus inside the open book's grid. Moving focus only marks a
                // card; the shown card stays until A or a click.
                int focus = moveInGrid(Math.Max(0, selectedAvailableCard), columns, cards.Count);
                if (focus != selectedAvailableCard)
                {
                    selectedAvailableCard = focus;
                    cards[focus].OnFocus();
                }
            }

            if (InputManager.WasLMouseClicked)
            {
                // Hit box of one half-scale grid card, moved onto each card in turn.
                Rectangle bounds = new Rectangle(0, 0, (int)(Card.Size.X * availableCardScale), (int)(Card.Size.Y * availableCardScale));
                for (int i = 0; i < cards.Count; i++)
                {
                    bounds.Location = cards[i].Position.ToPoint();
                    if (bounds.Contains(InputManager.MouseAtLMouseClicked))
                    {
                        // The first card hit takes the click, so the legend buttons below never
                        // see that click.
                        InputManager.TakeLMouseClicked();
                        OnSelectCard(i);
                        return;
                    }
                }
            }

            if (InputManager.IsActionTriggered(InputManager.Action.Ok))
            {
                SelectButtonSelected(this, EventArgs.Empty);
                return;
            }

            // Legend buttons get input last, only when nothing above has returned.
            katzButton.HandleInput(gameTime);
            kardzButton.HandleInput(gameTime);
            continueButton.HandleInput(gameTime);
            menuButton.HandleInput(gameTime);
        }
        #endregion

        #region Draw
        /// <summary>
        /// The open book and its cards, the card in focus marked; the card shown, large, with its
        /// sprite and its details under the prompts; the legend.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            // Converts the 0–255 transition alpha into a 0–1 factor that every colour below is
            // multiplied by, so the whole screen fades in and out together.
            float alpha = TransitionAlpha / 255f;
            List<Card> cards = isKatzOpen ? availableKatz : availableCards;

            ScreenManager.StartSpriteBatch();
            // The book tint tells which book is open: brown for Katz, slate blue for Kardz.
            spriteBatch.Draw(backgroundTexture, new Rectangle((int)backgroundPosition.X, (int)backgroundPosition.Y, 500, 560),
                (isKatzOpen ? Color.SaddleBrown : Color.DarkSlateBlue) * alpha);
            for (int i = 0; i < cards.Count; i++)
            {
                Card card = cards[i];
                if (i == selectedAvailableCard)
                {
                    // Gold frame 4 pixels larger on each side than the half-scale card marks the
                    // focused card.
                    spriteBatch.Draw(towerSelectionPanel, new Rectangle((int)card.Position.X - 4, (int)card.Position.Y - 4,
                        (int)(Card.Size.X * availableCardScale) + 8, (int)(Card.Size.Y * availableCardScale) + 8), Color.Gold * alpha);
                }
                card.Draw(spriteBatch, availableCardScale, i == selectedAvailableCard, gameTime);
            }

            if (helpCard != null)
            {
                spriteBatch.Draw(fadeTexture, new Rectangle((int)katzHelpCardPosition.X - 20, (int)katzHelpCardPosition.Y - 20, 700, 600), Color.Black * (0.6f * alpha));
                helpCard.Draw(spriteBatch, isKatzOpen ? katzHelpCardPosition : kardzHelpCardPosition, helpCardScale, true, gameTime);
                spriteBatch.Draw(itemBackground, new Rectangle((int)itemBackgroundPosition.X, (int)itemBackgroundPosition.Y, 160, 160), Color.SteelBlue * alpha);
                if (itemSprite != null && itemSprite.Texture != null)
                {
                    spriteBatch.Draw(itemSprite.Texture, new Rectangle((int)itemSpritePosition.X, (int)itemSpritePosition.Y, (int)(64 * scaleFactor), (int)(64 * scaleFactor)),
                        Color.White * alpha);
                }
                if (isKatzOpen)
                {
                    KatzHelp katz = (KatzHelp)helpCard.Item;
                    // The Katz movement row joins two options, so MovementType and MovementSpeed
                    // each become words before they are combined.
                    drawDetails(spriteBatch, alpha, new string[] { PROMPT_KATZ_NAME, PROMPT_KATZ_DIFFICULTY, PROMPT_KATZ_MOVEMENT, PROMPT_KATZ_ATTACK, PROMPT_KATZ_SPECIAL },
                        new string[] { katz.Name, katz.DifficultyDescription, describe(katz.MovementType) + ", " + describe(katz.MovementSpeed), katz.AttackDescription, katz.SpecialDescription });
                }
                else
                {
                    KardzHelp kard = (KardzHelp)helpCard.Item;
                    drawDetails(spriteBatch, alpha, new string[] { PROMPT_KARDZ_NAME, PROMPT_KARDZ_AVAILABILITY, PROMPT_KARDZ_DEFENSE, PROMPT_KARDZ_DURABILITY, PROMPT_KARDZ_MOVEMENT, PROMPT_KARDZ_SPECIAL },
                        new string[] { kard.Name, kard.AvailabilityDescription, kard.DefenseDescription, kard.DurabilityDescription, describe(kard.DefenseSpeed), kard.SpecialDescription });
                }
            }

            // The open book's button is drawn at full transition alpha and the other at half.
            katzButton.Draw(spriteBatch, (byte)(isKatzOpen ? TransitionAlpha : TransitionAlpha / 2));
            kardzButton.Draw(spriteBatch, (byte)(isKatzOpen ? TransitionAlpha / 2 : TransitionAlpha));
            continueButton.Draw(spriteBatch, TransitionAlpha);
            menuButton.Draw(spriteBatch, TransitionAlpha);
            ScreenManager.EndSpriteBatch();
        }

        /// <summary>
        /// Prompts and values are paired by index, so values needs at least as many entries as
        /// prompts. A null value is drawn as "-". Each row moves down by the caption font's line
        /// spacing plus 8 pixels, and values start 150 pixels right of their prompt.
        /// </summary>
        private void drawDetails(SpriteBatch spriteBatch, float alpha, string[] prompts, string[] values)
        {
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            Vector2 position = descriptionPosition;
            for (int i = 0; i < prompts.Length; i++)
            {
                spriteBatch.DrawString(captionFont, prompts[i], position, FontManager.CaptionColor * alpha);
                spriteBatch.DrawString(descriptionFont, values[i] ?? "-", position + new Vector2(150, 0), FontManager.DescriptionColor * alpha);
                position.Y += captionFont.LineSpacing + 8;
            }
        }

        /// <summary>
        /// An option of the data as words: VERY_SLOW is "Very slow".
        /// </summary>
        private static string describe(Enum option)
        {
            // A value with no name gives its number as text, which the case changes leave as it
            // is.
            string words = option.ToString().Replace('_', ' ').ToLowerInvariant();
            return char.ToUpperInvariant(words[0]) + words.Substring(1);
        }
        #endregion
    }
}
