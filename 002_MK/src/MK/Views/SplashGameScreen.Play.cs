/*
 * This minigame alternates a hidden phase and a shown phase on two threshold counters. When a hide
 * wait ends, one random character that is neither destroyed nor already shown is marked shown, up
 * to _maxTargets; when a show wait ends, all marks are cleared and the hide wait starts again. The
 * player moves a tile cursor over the map, and Ok splashes that tile: hitting a shown character
 * drains it and counts toward _requiredHits, and any other splash counts a miss. Update drops
 * marks for characters the manager no longer has, and starts the end prompt once the session
 * reports completion.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// The splash game: the katz of the challenge show and hide on their counters; a splash on
    /// the tile of a shown katz is a hit and disapurrs it, its collar reclaimed on its own, any
    /// other splash a miss. Enough hits win; more misses than allowed lose.
    /// </summary>
    public partial class SplashGameScreen
    {
        /// <summary>
        /// Static, so the cursor tile is shared by every instance; LoadContent resets it each time.
        /// </summary>
        private static Point _selectedGameTilePoint;
        private Texture2D cursorTexture;

        public int Hits
        {
            get { return _hits; }
        }

        public int Misses
        {
            get { return _misses; }
        }

        public List<GameCharacter> ShownCharacters
        {
            get { return _shownCharacters; }
        }

        public override void LoadContent()
        {
            base.LoadContent();
            // Turned on so the HUD reclaims on its own, with no step needed from this screen after
            // a hit.
            HudManager.AutoReclaim = true;
            _hits = 0;
            _misses = 0;
            _requiredHits = 3;
            // Misses are compared with >, so three misses are allowed and the fourth loses.
            _maxMisses = 3;
            _maxTargets = 1;
            // Random.Next leaves out its upper bound, so a show wait is drawn from 1500 to 2499
            // and a hide wait from 500 to 1499.
            _showWaitMinThreshold = 1500;
            _showWaitMaxThreshold = 2500;
            _hideWaitMinThreshold = 500;
            _hideWaitMaxThreshold = 1500;
            _shownCharacters = new List<GameCharacter>();
            _claimItems = CharacterManager.ActiveClaims;
            // The cursor starts in the left column, on the middle row; with 10 rows it is row 5.
            _selectedGameTilePoint = new Point(0, TileManager.Map.MapData.MapDimensions.Y / 2);
            cursorTexture = ContentCacheManager.GetHudTexture("TopPanelUnderlay");
            _counters = new ThresholdCounters();
            // Each stop handler starts the other counter, which keeps the two phases cycling. Only
            // the hide wait is started here, so the game opens with nothing shown.
            _counters.Add(COUNTER_NAME_SHOW_WAIT, handleShowWaitStop);
            _counters.Add(COUNTER_NAME_HIDE_WAIT, handleHideWaitStop);
            _counters.Start(COUNTER_NAME_HIDE_WAIT, SessionManager.CurrentTime, _random.Next(_hideWaitMinThreshold, _hideWaitMaxThreshold));
        }

        /// <summary>
        /// A hidden katz shows itself for the show wait.
        /// </summary>
        private void handleHideWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            List<GameCharacter> hidden = CharacterManager.CurrentCharacters.FindAll(delegate(GameCharacter character)
                { return !character.IsDestroyed && !_shownCharacters.Contains(character); });
            // When no candidate is left or the limit is reached, nothing is shown, but the show
            // counter still starts so the cycle goes on.
            if (hidden.Count > 0 && _shownCharacters.Count < _maxTargets)
                _shownCharacters.Add(hidden[_random.Next(hidden.Count)]);
            // Timed from the game time carried in the event, not from the session clock.
            _counters.Start(COUNTER_NAME_SHOW_WAIT, gameModificationArgs.Value, _random.Next(_showWaitMinThreshold, _showWaitMaxThreshold));
        }

        /// <summary>
        /// The shown katz hide again for the hide wait.
        /// </summary>
        private void handleShowWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            _shownCharacters.Clear();
            _counters.Start(COUNTER_NAME_HIDE_WAIT, gameModificationArgs.Value, _random.Next(_hideWaitMinThreshold, _hideWaitMaxThreshold));
        }

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            // A character the manager has removed loses its mark here, so it can no longer be
            // drawn as shown or hit.
            _shownCharacters.RemoveAll(delegate(GameCharacter character) { return !CharacterManager.CurrentCharacters.Contains(character); });
            // The _isWaitingForUser check keeps this from starting the prompt again while it is
            // already waiting.
            if (SessionManager.GameState == SessionManager.GameStateOption.Complete && HudManager.IsCompleting
                && !HudManager.IsWaitingOnMessage && !_isWaitingForUser)
            {
                _hasWon = HudManager.HasWon;
                StartEndGamePrompt(gameTime);
            }
        }

        /// <summary>
        /// The cursor moves over the map; Ok splashes its tile.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // While the end prompt takes the input, the cursor and splash are frozen.
            if (HandleEndGamePrompt())
                return;
            Point dimensions = TileManager.Map.MapData.MapDimensions;
            // Each trigger moves one tile, and each axis is kept within 0 to dimension minus 1.
            if (InputManager.IsActionTriggered(InputManager.Action.CursorLeft) && _selectedGameTilePoint.X > 0)
                _selectedGameTilePoint.X--;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorRight) && _selectedGameTilePoint.X < dimensions.X - 1)
                _selectedGameTilePoint.X++;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorUp) && _selectedGameTilePoint.Y > 0)
                _selectedGameTilePoint.Y--;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorDown) && _selectedGameTilePoint.Y < dimensions.Y - 1)
                _selectedGameTilePoint.Y++;
            // Returns after the splash so MainMenu is not handled in the same frame.
            if (InputManager.IsActionTriggered(InputManager.Action.Ok))
            {
                Splash(gameTime, _selectedGameTilePoint);
                return;
            }
            // Only the MainMenu action reaches the base handler; other input stops here.
            if (InputManager.IsActionTriggered(InputManager.Action.MainMenu))
                base.HandleInput(gameTime);
        }

        /// <summary>
        /// Splashes the tile: a shown katz on it is hit and disapurrs; else it is a miss.
        /// </summary>
        public void Splash(GameTime gameTime, Point tile)
        {
            // Once the game has ended or before it starts, splashes count neither hits nor misses.
            if (SessionManager.GameState != SessionManager.GameStateOption.Started)
                return;
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            // A character's tile is taken from its centre. With 64 by 64 tiles and Position (128,
            // 64), the point given to GetGameTile is (160, 96).
            GameCharacter target = _shownCharacters.Find(delegate(GameCharacter character)
                { return TileManager.GetGameTile(character.Position + new Vector2(tileSize.X / 2, tileSize.Y / 2)) == tile; });
            if (target != null)
            {
                CharacterStatisticStatus durability = target.GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Durability);
                target.Damage(gameTime, -durability.RemainingValue);
                // The mark is removed at once, so a second splash on the same tile in this show
                // phase finds no target and counts a miss.
                _shownCharacters.Remove(target);
                _hits++;
                // The third hit ends the game as won and opens the prompt right away.
                if (_hits >= _requiredHits)
                {
                    EndMiniGame(true);
                    StartEndGamePrompt(gameTime);
                }
                return;
            }
            _misses++;
            // With _maxMisses 3, the fourth miss ends the game as lost.
            if (_misses > _maxMisses)
            {
                EndMiniGame(false);
                StartEndGamePrompt(gameTime);
            }
        }

        /// <summary>
        /// The shown katz marked, the cursor on its tile, hits and misses, and the prompt of the end.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            // The base draws the map first; the marks, cursor and counts go on top of it.
            base.Draw(gameTime);
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont font = FontManager.GetFont(FontManager.CaptionFontIndex);
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            ScreenManager.StartSpriteBatch();
            foreach (GameCharacter character in _shownCharacters)
            {
                Vector2 position = TileManager.MapOriginPosition + character.Position;
                spriteBatch.Draw(cursorTexture, new Rectangle((int)position.X, (int)position.Y, tileSize.X, tileSize.Y), Color.Red * 0.5f);
            }
            // Recomputed every draw from the cursor tile, in screen space through the map origin.
            selectedGameTilePosition = TileManager.MapOriginPosition + TileManager.GetPosition(_selectedGameTilePoint);
            spriteBatch.Draw(cursorTexture, new Rectangle((int)selectedGameTilePosition.X, (int)selectedGameTilePosition.Y, tileSize.X, tileSize.Y), Color.Gold * 0.4f);
            // For example "Hits: 1/3   Misses: 2/3", placed two lines above the bottom of the map
            // area.
            spriteBatch.DrawString(font, "Hits: " + _hits + "/" + _requiredHits + "   Misses: " + _misses + "/" + _maxMisses,
                new Vector2(MapArea.X + 40, MapArea.Bottom - 2 * font.LineSpacing), FontManager.HighlightColor);
            ScreenManager.EndSpriteBatch();
            // Drawn after the sprite batch is closed, since DrawEndGamePrompt handles its own
            // drawing.
            if (_isWaitingForUser)
                DrawEndGamePrompt(MESSAGE_PRESS, MESSAGE_TO_CONTINUE);
        }

        private void SplashScreen_Exiting(object sender, EventArgs e)
        {
            // Ends the session when the screen exits.
            SessionManager.EndSession();
        }
    }
}
