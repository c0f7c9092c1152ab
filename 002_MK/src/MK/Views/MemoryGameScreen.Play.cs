using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// The memory game: the challenge's starting items lie face down as pairs of hidden kardz;
    /// two turned up that match stay up, two that don't are a wrong guess and turn back after the
    /// show wait. All matched wins; more wrong guesses than allowed lose.
    /// </summary>
    public partial class MemoryGameScreen
    {
        private const int NUMBER_OF_COLUMNS = 6;
        private const int CARD_SIZE = 96;

        private List<string> _cardNames = new List<string>();
        private Texture2D cardTexture;

        /// <summary>
        /// The item of each kard, in the order they lie.
        /// </summary>
        public IList<string> CardNames
        {
            get { return _cardNames; }
        }

        public int WrongGuesses
        {
            get { return _wrongGuesses; }
        }

        public int MaxGuesses
        {
            get { return _maxGuesses; }
        }

        /// <summary>
        /// Lays out two kardz of each starting item, shuffled, face down over the map.
        /// </summary>
        public override void LoadContent()
        {
            base.LoadContent();
            _maxSelections = 2;
            _wrongGuesses = 0;
            _counters = new ThresholdCounters();
            _counters.Add(COUNTER_NAME_SHOW_WAIT, handleShowWaitStop);
            cardTexture = ContentCacheManager.GetHudTexture("TopPanelUnderlay");

            List<string> names = new List<string>();
            foreach (ContentNameCount entry in SessionManager.CurrentSession.CurrentChallenge.ChallengeData.StartingItems)
            {
                names.Add(entry.ContentName);
                names.Add(entry.ContentName);
            }
            Random random = SessionManager.Random;
            while (names.Count > 0)
            {
                int index = random.Next(names.Count);
                HiddenTower card = new HiddenTower(ContentCacheManager.GetItemContent(names[index]));
                card.SetPosition(new Vector2(MapArea.X + 40 + (_hiddenTowers.Count % NUMBER_OF_COLUMNS) * (CARD_SIZE + 16),
                    MapArea.Y + 40 + (_hiddenTowers.Count / NUMBER_OF_COLUMNS) * (CARD_SIZE + 16)));
                _hiddenTowers.Add(card);
                _cardNames.Add(names[index]);
                names.RemoveAt(index);
            }
            _maxGuesses = _hiddenTowers.Count / 2;
            areCardsLoaded = true;
        }

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            if (SessionManager.GameState == SessionManager.GameStateOption.Complete && HudManager.IsCompleting
                && !HudManager.IsWaitingOnMessage && !_isWaitingForUser)
            {
                _hasWon = HudManager.HasWon;
                StartEndGamePrompt(gameTime);
            }
        }

        /// <summary>
        /// The cursor moves over the kardz; Ok turns the one with focus up.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            if (HandleEndGamePrompt())
                return;
            if (areCardsLoaded && !_counters.IsCounting(COUNTER_NAME_SHOW_WAIT))
            {
                hasFocusAvailableCard = moveInGrid(hasFocusAvailableCard, NUMBER_OF_COLUMNS, _hiddenTowers.Count);
                if (InputManager.IsActionTriggered(InputManager.Action.Ok))
                {
                    SelectCard(gameTime, hasFocusAvailableCard);
                    return;
                }
            }
            base.HandleInput(gameTime);
        }

        /// <summary>
        /// Turns the kard up; with two up, a pair stays up and the game is won when none is left
        /// down, a wrong pair is a wrong guess and turns back after the show wait.
        /// </summary>
        public void SelectCard(GameTime gameTime, int index)
        {
            HiddenTower card = _hiddenTowers[index];
            if (card.IsShown || _isWaitingForUser || SessionManager.GameState != SessionManager.GameStateOption.Started)
                return;
            selectedAvailableCard = index;
            card.Show(gameTime);
            _selectedCards.Add(card);
            if (_selectedCards.Count < _maxSelections)
                return;

            if (_cardNames[_hiddenTowers.IndexOf(_selectedCards[0])] == _cardNames[_hiddenTowers.IndexOf(_selectedCards[1])])
            {
                _selectedCards.Clear();
                if (_hiddenTowers.TrueForAll(delegate(HiddenTower hidden) { return hidden.IsShown; }))
                {
                    EndMiniGame(true);
                    StartEndGamePrompt(gameTime);
                }
                return;
            }
            _wrongGuesses++;
            if (_wrongGuesses > _maxGuesses)
            {
                EndMiniGame(false);
                StartEndGamePrompt(gameTime);
                return;
            }
            _counters.Start(COUNTER_NAME_SHOW_WAIT, gameTime, _showWaitThreshold);
        }

        private void handleShowWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            foreach (HiddenTower card in _selectedCards)
                card.Hide(gameModificationArgs.Value);
            _selectedCards.Clear();
        }

        /// <summary>
        /// The kardz over the map: face down blank, face up with their item's name, the one with
        /// focus framed; the wrong guesses left, and the prompt of the end.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            base.Draw(gameTime);
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont font = FontManager.GetFont(FontManager.CaptionFontIndex);
            ScreenManager.StartSpriteBatch();
            for (int i = 0; i < _hiddenTowers.Count; i++)
            {
                Vector2 position = _hiddenTowers[i].Position;
                Rectangle area = new Rectangle((int)position.X, (int)position.Y, CARD_SIZE, CARD_SIZE);
                if (i == hasFocusAvailableCard)
                    spriteBatch.Draw(cardTexture, new Rectangle(area.X - 4, area.Y - 4, area.Width + 8, area.Height + 8), Color.Gold);
                spriteBatch.Draw(cardTexture, area, _hiddenTowers[i].IsShown ? Color.White : Color.SteelBlue);
                if (_hiddenTowers[i].IsShown)
                    spriteBatch.DrawString(font, _cardNames[i], new Vector2(area.X + 4, area.Center.Y - font.LineSpacing / 2), Color.Black);
            }
            spriteBatch.DrawString(font, "Wrong guesses: " + _wrongGuesses + "/" + _maxGuesses,
                new Vector2(MapArea.X + 40, MapArea.Bottom - 2 * font.LineSpacing), FontManager.HighlightColor);
            ScreenManager.EndSpriteBatch();
            if (_isWaitingForUser)
                DrawEndGamePrompt(MESSAGE_PRESS, MESSAGE_TO_CONTINUE);
        }

        private void MemoryScreen_Exiting(object sender, EventArgs e)
        {
            SessionManager.EndSession();
        }
    }
}
