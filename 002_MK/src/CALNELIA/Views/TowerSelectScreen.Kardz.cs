/*
 * Lets the player choose kardz for the current challenge before it is played. LoadContent fixes
 * the layout and the slot count, then calls LoadCards. createTowerCards fills availableCards and
 * TowerManager.AvailableCards in step, so the same index names the same kard in both lists, and it
 * recounts TimesSelected from chosenCards. chooseCard and removeCard keep the count, the IsChosen
 * mark and the chosen row's positions in agreement. selectedAvailableCard and selectedChosenCard,
 * each -1 when unused, decide what X acts on and which card is described. checkOKToContinue may
 * stop the start once with a popup, and StartChallenge hands the chosen cards to TowerManager and
 * loads the game.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Views
{
    /// <summary>
    /// The kardz the challenge offers (its starting kardz, each as many times as its count, and
    /// the kardz the player owns), the katz it brings, and the kardz chosen for it, at most as
    /// many as it has slots and never more than eight. X chooses the kard in focus, or removes the
    /// chosen one in focus; LB and RB move along the chosen ones; A plays, asking first when the
    /// choice looks short; B goes back to the main menu.
    /// </summary>
    public partial class TowerSelectScreen
    {
        #region Fields
        private const string _KardzHeaderText = "Kardz";
        private const string _KatzHeaderText = "Katz";
        private const string _KatzCardTextureName = "Cards\\Katz";

        /// <summary>
        /// Set once the player has been asked whether the kardz chosen will do; the question is
        /// not asked again until the choice changes.
        /// </summary>
        private bool _hasAskedToContinue;

        /// <summary>
        /// Used both for the empty slot backgrounds and for the gold frame around the selected
        /// card.
        /// </summary>
        private Texture2D selectionTexture;
        private Texture2D xButtonTexture;
        private Texture2D bumperTexture;
        #endregion

        #region Initialization
        public TowerSelectScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            ScreenManager.SetLoadingMessage(_MSG_LOADING_CARDS);
            kardzHeaderPosition = new Vector2(40, 24);
            kardzPosition = new Vector2(40, 70);
            katzHeaderPosition = new Vector2(600, 24);
            katzPosition = new Vector2(600, 70);
            descriptionPosition = new Vector2(800, 70);
            cardHolderPosition = new Vector2(40, 570);
            legendPosition = new Vector2(720, 580);
            menuButtonPosition = legendPosition + new Vector2(260, 0);
            // Chosen kardz are drawn at the same scale as the offered ones.
            chosenCardScale = availableCardScale;
            // _availableCardGap is the horizontal gap, both in the grid and in the chosen row.
            // _cardGap is the vertical gap between grid rows and leaves room for the count drawn 1
            // pixel below each card.
            _availableCardGap = 6;
            _cardGap = 14;

            selectionTexture = ContentCacheManager.GetHudTexture("TowerSelectionPanel");
            xButtonTexture = ContentCacheManager.GetHudTexture("ButtonXBlueUp");
            bumperTexture = ContentCacheManager.GetHudTexture("ButtonLBBlueUp");
            continueButton = createLegendButton("ButtonABlueUp", btnAText, legendPosition, ContinueMenuEntrySelected);
            menuButton = createLegendButton("ButtonBBlueUp", btnBText, menuButtonPosition, MenuButtonSelected);

            Challenge challenge = SessionManager.CurrentSession.CurrentChallenge.ChallengeData;
            // The slot count is capped. For example, a challenge with 10 slots and a
            // MAX_TOWERSTOCHOOSE of 8 gives 8, while one with 5 slots gives 5.
            _maxSlots = Math.Min(MAX_TOWERSTOCHOOSE, challenge.SlotsAvailableForInventory);
            // Each load begins with no kard chosen.
            chosenCards = new List<Card>();
            LoadCards();
        }
        #endregion

        #region Kardz
        /// <summary>
        /// Rows leave room under each card for how many times it is chosen.
        /// </summary>
        private Vector2 getCardPosition(Vector2 origin, int index, int columns, float scale)
        {
            // A cell is one scaled card plus its gaps. The index picks the column by remainder and
            // the row by quotient, so with 4 columns index 6 lands at column 2, row 1.
            Vector2 cell = new Vector2(Card.Size.X * scale + _availableCardGap, Card.Size.Y * scale + _cardGap);
            return origin + new Vector2(index % columns * cell.X, index / columns * cell.Y);
        }

        /// <summary>
        /// The challenge's starting kardz, then the kardz the player owns that are not among them,
        /// each offered as many times as its count says (once when it has none).
        /// </summary>
        private void createTowerCards()
        {
            Challenge challenge = SessionManager.CurrentSession.CurrentChallenge.ChallengeData;
            // The starting items are copied, so adding the owned kardz never changes the
            // challenge's own list.
            List<ContentNameCount> kardz = new List<ContentNameCount>(challenge.StartingItems);
            List<string> owned = SessionManager.Profile.Player.InventoryContentNames;
            if (owned != null)
            {
                foreach (string name in owned)
                {
                    // An owned kard whose name is already among the starting items is not added a
                    // second time.
                    if (!kardz.Exists(delegate(ContentNameCount kard) { return kard.ContentName == name; }))
                    {
                        ContentNameCount kard = new ContentNameCount();
                        kard.ContentName = name;
                        kardz.Add(kard);
                    }
                }
            }

            availableCards = new List<Card>();
            // Both lists are rebuilt together, so index i means the same kard in each. chooseCard,
            // removeCard and Draw index one list with the other's index.
            TowerManager.AvailableCards.Clear();
            foreach (ContentNameCount kard in kardz)
            {
                // Kardz beyond the grid's capacity are not offered. For example, 4 columns by 3
                // rows offers at most 12.
                if (availableCards.Count == NUMBER_OF_CARD_COLUMNS * NUMBER_OF_CARD_ROWS)
                    break;
                Card card = TowerManager.CreateCard(ContentCacheManager.GetItemContent(kard.ContentName));
                card.Position = getCardPosition(kardzPosition, availableCards.Count, NUMBER_OF_CARD_COLUMNS, availableCardScale);
                card.HasFocus += CardHasFocus;
                TowerManager.AvailableCard available = new TowerManager.AvailableCard();
                available.TheCard = card;
                // A kard without a CountRange, as the added owned ones are built here, may be
                // chosen exactly once.
                available.Range = kard.CountRange ?? new Int32Range { Minimum = 1, Maximum = 1 };
                // The count is rebuilt from the chosen row by matching Text, so a reload keeps the
                // counts of cards already chosen.
                available.TimesSelected = chosenCards.FindAll(delegate(Card chosen) { return chosen.Text == card.Text; }).Count;
                card.IsChosen = available.TimesSelected > 0;
                availableCards.Add(card);
                TowerManager.AvailableCards.Add(available);
            }
            // Focus is clamped to the last card, or to 0 when none is offered. For example, focus
            // 9 with 5 cards becomes 4.
            hasFocusAvailableCard = Math.Min(hasFocusAvailableCard, Math.Max(0, availableCards.Count - 1));
        }

        /// <summary>
        /// The katz the challenge names on its character cards.
        /// </summary>
        private void createKatzCards()
        {
            availableKatz = new List<Card>();
            foreach (string name in SessionManager.CurrentSession.CurrentChallenge.ChallengeData.CharacterCards)
            {
                if (availableKatz.Count == NumberOfKatzColumns * NumberOfKatzRows)
                    break;
                // Katz are shown only. They never enter TowerManager's lists, and they use one
                // texture whether or not they can be selected.
                Card card = new Card(name, "");
                card.Font = FontManager.GetFont(FontManager.HudDetailFontIndex);
                card.SetCanSelectTexture(_KatzCardTextureName);
                card.SetCannotSelectTexture(_KatzCardTextureName);
                card.Position = getCardPosition(katzPosition, availableKatz.Count, NumberOfKatzColumns, availableCardScale);
                availableKatz.Add(card);
            }
        }

        /// <summary>
        /// Chooses the kard in focus once more, while there is a slot for it and it has been
        /// chosen fewer times than it is offered.
        /// </summary>
        private bool chooseCard(GameTime gameTime, int index)
        {
            TowerManager.AvailableCard available = TowerManager.AvailableCards[index];
            // The choice is refused with the GoBack cue when every slot is full or the kard has
            // reached its maximum. For example, a range maximum of 2 already chosen twice is
            // refused.
            if (chosenCards.Count >= _maxSlots || available.TimesSelected >= available.Range.Maximum)
            {
                AudioManager.PlayCue("GoBack");
                return false;
            }
            // The chosen row gets a card of its own, made from the same item. It is placed in the
            // next free slot at count × (scaled width + gap).
            Card card = TowerManager.CreateCard((BaseItem)available.TheCard.Item);
            card.Position = cardHolderPosition + new Vector2(chosenCards.Count * (Card.Size.X * chosenCardScale + _availableCardGap), 0);
            chosenCards.Add(card);
            available.TimesSelected++;
            // The raised count is stored back at the kard's index, as removeCard does, so Draw and
            // the next check read it.
            TowerManager.AvailableCards[index] = available;
            available.TheCard.Choose(gameTime);
            // Any change to the choice lets checkOKToContinue ask again.
            _hasAskedToContinue = false;
            return true;
        }

        /// <summary>
        /// Removes the chosen kard; the kard it came from can be chosen again.
        /// </summary>
        private void removeCard(int index)
        {
            Card card = chosenCards[index];
            chosenCards.RemoveAt(index);
            // The remaining chosen cards close the gap, using the same slot spacing as chooseCard.
            for (int i = 0; i < chosenCards.Count; i++)
            {
                chosenCards[i].Position = cardHolderPosition + new Vector2(i * (Card.Size.X * chosenCardScale + _availableCardGap), 0);
            }
            // The offered kard is found by Text, taking the first match. Its count drops, and it
            // loses its chosen mark when the count reaches zero.
            int availableIndex = availableCards.FindIndex(delegate(Card available) { return available.Text == card.Text; });
            TowerManager.AvailableCard entry = TowerManager.AvailableCards[availableIndex];
            entry.TimesSelected--;
            TowerManager.AvailableCards[availableIndex] = entry;
            availableCards[availableIndex].IsChosen = entry.TimesSelected > 0;
            // Selection stays at the same index or moves to the new last card. For example,
            // removing index 3 of 4 leaves 3 cards and selects 2. Removing the only card sets the
            // selection to -1 and puts the focus back to 0.
            selectedChosenCard = chosenCards.Count == 0 ? -1 : Math.Min(index, chosenCards.Count - 1);
            hasFocusChosenCard = Math.Max(0, selectedChosenCard);
            _hasAskedToContinue = false;
        }

        /// <summary>
        /// Asks once, before playing, whether no kardz, no tap for the water or slots left empty
        /// are meant; a yes plays.
        /// </summary>
        private bool checkOKToContinue()
        {
            string message = null;
            // Only the first case that applies is asked about: none chosen, then no Tap kard, then
            // slots still free. For example, 3 of 5 chosen including a Tap gives the slots
            // message.
            if (chosenCards.Count == 0)
                message = _MSG_MISSING_TOWER;
            else if (!chosenCards.Exists(delegate(Card card) { return ((BaseItem)card.Item).TypeOfItem == BaseItem.ItemType.Tap; }))
                message = _MSG_MISSING_TAP;
            else if (chosenCards.Count < _maxSlots)
                message = _MSG_SLOTS_AVAILABLE;
            // The flag is set before the popup opens and stays set until the choice changes.
            // Pressing A again after answering the popup therefore goes ahead without asking.
            if (message == null || _hasAskedToContinue)
                return true;

            _hasAskedToContinue = true;
            MessagePopup confirm = new MessagePopup(message);
            confirm.Accepted += ConfirmContinueAccepted;
            ScreenManager.AddScreen(confirm);
            return false;
        }

        /// <summary>
        /// The chosen kardz go into the challenge's slots, and it loads to be played.
        /// </summary>
        private void StartChallenge()
        {
            // TowerManager's chosen list is replaced, not appended to.
            TowerManager.ChosenCards.Clear();
            TowerManager.ChosenCards.AddRange(chosenCards);
            AudioManager.PlayCue("Continue");
            LoadingScreen.Load(ScreenManager, true, new GameplayScreen());
        }

        private void focusAvailableCard(int index)
        {
            hasFocusAvailableCard = index;
            selectedAvailableCard = index;
            selectedChosenCard = -1;
            availableCards[index].OnFocus();
        }

        private void focusChosenCard(int index)
        {
            // The index wraps into range, negatives included. With 3 cards, -1 becomes (-1 % 3 +
            // 3) % 3 = 2, and 3 becomes 0. The callers guard on a non-empty row, since an empty
            // row would divide by zero.
            hasFocusChosenCard = (index % chosenCards.Count + chosenCards.Count) % chosenCards.Count;
            selectedChosenCard = hasFocusChosenCard;
            selectedAvailableCard = -1;
            chosenCards[selectedChosenCard].OnFocus();
        }
        #endregion

        #region Update
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            // The legend buttons need their Update every frame to choose their textures.
            continueButton.Update(gameTime);
            menuButton.Update(gameTime);
        }
        #endregion

        #region Handle Input
        /// <summary>
        /// B goes back, A plays, Y opens the R&amp;D screen. The cursor
        /// moves over the kardz offered, LB and RB along the chosen ones, and X (or a click on a
        /// card) chooses or removes the card in focus.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // Back, Ok and Build each return, so in a frame where one acts no card input is
            // handled.
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                HandleBackButton(EventArgs.Empty);
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.Ok))
            {
                ContinueMenuEntrySelected(this, EventArgs.Empty);
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.Build))
            {
                BuildScreen buildScreen = new BuildScreen();
                buildScreen.InventoryUpdated += HandleInventoryUpdated;
                // The flag is cleared whenever the build screen exits.
                buildScreen.Exiting += delegate { _isBuildScreenShowing = false; };
                _isBuildScreenShowing = true;
                ScreenManager.AddScreen(buildScreen);
                return;
            }

            // When no chosen card is selected, LB and RB jump to the chosen card that last had
            // focus. Otherwise they step to the previous or next chosen card, wrapping at the
            // ends.
            if (chosenCards.Count > 0 && InputManager.IsActionTriggered(InputManager.Action.PageLeft))
                focusChosenCard(selectedChosenCard < 0 ? hasFocusChosenCard : selectedChosenCard - 1);
            if (chosenCards.Count > 0 && InputManager.IsActionTriggered(InputManager.Action.PageRight))
                focusChosenCard(selectedChosenCard < 0 ? hasFocusChosenCard : selectedChosenCard + 1);

            if (availableCards.Count > 0)
            {
                int focus = moveInGrid(hasFocusAvailableCard, NUMBER_OF_CARD_COLUMNS, availableCards.Count);
                // Focus also returns to the grid when neither selection is set, as after the last
                // chosen card is removed.
                if (focus != hasFocusAvailableCard || (selectedAvailableCard < 0 && selectedChosenCard < 0))
                    focusAvailableCard(focus);
            }

            if (InputManager.WasLMouseClicked)
            {
                // A single scaled card rectangle is moved over each card in turn. Offered cards
                // are tested before chosen ones, and the first hit takes the click and ends the
                // input for the frame.
                Rectangle bounds = new Rectangle(0, 0, (int)(Card.Size.X * availableCardScale), (int)(Card.Size.Y * availableCardScale));
                for (int i = 0; i < availableCards.Count; i++)
                {
                    bounds.Location = availableCards[i].Position.ToPoint();
                    if (bounds.Contains(InputManager.MouseAtLMouseClicked))
                    {
                        InputManager.TakeLMouseClicked();
                        focusAvailableCard(i);
                        // A click on an offered card both focuses it and tries to choose it, and a
                        // refusal only plays the cue.
                        chooseCard(gameTime, i);
                        return;
                    }
                }
                for (int i = 0; i < chosenCards.Count; i++)
                {
                    bounds.Location = chosenCards[i].Position.ToPoint();
                    if (bounds.Contains(InputManager.MouseAtLMouseClicked))
                    {
                        InputManager.TakeLMouseClicked();
                        removeCard(i);
                        return;
                    }
                }
            }

            // X removes the selected chosen card when there is one, and otherwise chooses the
            // selected offered card.
            if (InputManager.IsActionTriggered(InputManager.Action.SelectCard))
            {
                if (selectedChosenCard >= 0)
                    removeCard(selectedChosenCard);
                else if (selectedAvailableCard >= 0)
                    chooseCard(gameTime, selectedAvailableCard);
            }

            // The legend buttons handle their own focus-and-Ok input and clicks.
            continueButton.HandleInput(gameTime);
            menuButton.HandleInput(gameTime);
        }
        #endregion

        #region Draw
        /// <summary>
        /// The kardz offered, with how many times each is chosen of how many it may be; the katz;
        /// the kard in focus described; the chosen kardz in their slots; the legend.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            float alpha = TransitionAlpha / 255f;
            // The X label reads remove while a chosen card is selected, and choose otherwise.
            btnXText = selectedChosenCard >= 0 ? MESSAGE_REMOVE : MESSAGE_CHOOSE;

            ScreenManager.StartSpriteBatch();
            spriteBatch.DrawString(headerFont, _KardzHeaderText, kardzHeaderPosition, FontManager.TitleColor * alpha);
            spriteBatch.DrawString(headerFont, _KatzHeaderText, katzHeaderPosition, FontManager.TitleColor * alpha);
            for (int i = 0; i < availableCards.Count; i++)
            {
                Card card = availableCards[i];
                drawCard(spriteBatch, card, availableCardScale, i == selectedAvailableCard, gameTime);
                TowerManager.AvailableCard available = TowerManager.AvailableCards[i];
                // Shows how many times the kard is chosen over its maximum, such as "1/2", 1 pixel
                // under the card.
                spriteBatch.DrawString(FontManager.GetFont(FontManager.HudDetailFontIndex), available.TimesSelected + "/" + available.Range.Maximum,
                    card.Position + new Vector2(0, Card.Size.Y * availableCardScale + 1), FontManager.CountColor * alpha);
            }
            foreach (Card card in availableKatz)
            {
                drawCard(spriteBatch, card, availableCardScale, false, gameTime);
            }
            // Backgrounds are drawn for every slot before the chosen cards, so empty slots stay
            // visible.
            for (int i = 0; i < _maxSlots; i++)
            {
                Vector2 slot = cardHolderPosition + new Vector2(i * (Card.Size.X * chosenCardScale + _availableCardGap), 0);
                spriteBatch.Draw(selectionTexture, new Rectangle((int)slot.X, (int)slot.Y, (int)(Card.Size.X * chosenCardScale), (int)(Card.Size.Y * chosenCardScale)),
                    Color.SaddleBrown * alpha);
            }
            for (int i = 0; i < chosenCards.Count; i++)
            {
                drawCard(spriteBatch, chosenCards[i], chosenCardScale, i == selectedChosenCard, gameTime);
            }
            // A filled-over-total count such as "3/5" sits just above the slot row.
            spriteBatch.DrawString(captionFont, chosenCards.Count + "/" + _maxSlots,
                cardHolderPosition - new Vector2(0, captionFont.LineSpacing + 4), FontManager.CountColor * alpha);

            // The selected chosen card is described first. Otherwise the offered card with focus
            // is described, and nothing when none is offered.
            Card focused = selectedChosenCard >= 0 ? chosenCards[selectedChosenCard] : (availableCards.Count > 0 ? availableCards[hasFocusAvailableCard] : null);
            if (focused != null)
            {
                BaseItem kard = (BaseItem)focused.Item;
                spriteBatch.DrawString(headerFont, kard.Name, descriptionPosition, FontManager.TitleColor * alpha);
                Vector2 position = descriptionPosition + new Vector2(0, headerFont.LineSpacing + 8);
                // The description is wrapped to 440 pixels, and a null description is treated as
                // empty.
                foreach (string line in wrap(descriptionFont, kard.Description ?? "", 440))
                {
                    spriteBatch.DrawString(descriptionFont, line, position, FontManager.DescriptionColor * alpha);
                    position.Y += descriptionFont.LineSpacing;
                }
            }

            continueButton.Draw(spriteBatch, TransitionAlpha);
            menuButton.Draw(spriteBatch, TransitionAlpha);
            // The X legend sits 70 pixels below the A/B buttons, and the LB/RB legend 170 pixels
            // to its right.
            Vector2 xPosition = legendPosition + new Vector2(0, 70);
            spriteBatch.Draw(xButtonTexture, xPosition, Color.White * alpha);
            spriteBatch.DrawString(captionFont, btnXText, xPosition + new Vector2(xButtonTexture.Width + 8, (xButtonTexture.Height - captionFont.LineSpacing) / 2), FontManager.DisplayColor * alpha);
            Vector2 bumperPosition = xPosition + new Vector2(170, 0);
            spriteBatch.Draw(bumperTexture, bumperPosition, Color.White * alpha);
            spriteBatch.DrawString(captionFont, btnLBText + " / " + btnRBText, bumperPosition + new Vector2(bumperTexture.Width + 8, (bumperTexture.Height - captionFont.LineSpacing) / 2),
                FontManager.DisplayColor * alpha);
            ScreenManager.EndSpriteBatch();
        }

        private void drawCard(SpriteBatch spriteBatch, Card card, float scale, bool isSelected, GameTime gameTime)
        {
            if (isSelected)
            {
                // The gold frame reaches 4 pixels beyond the card on every side.
                spriteBatch.Draw(selectionTexture, new Rectangle((int)card.Position.X - 4, (int)card.Position.Y - 4,
                    (int)(Card.Size.X * scale) + 8, (int)(Card.Size.Y * scale) + 8), Color.Gold);
            }
            // A card is drawn highlighted when it is selected or when it has been chosen at least
            // once.
            card.Draw(spriteBatch, scale, isSelected || card.IsChosen, gameTime);
        }
        #endregion
    }
}
