using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Views
{
    /// <summary>
    /// The mini game on the screen: its challenge loaded and started, the caption of its end and
    /// the prompt that leaves it for the mini games.
    /// </summary>
    public partial class MiniGameScreen
    {
        private Rectangle mapArea;
        private Texture2D aButtonTexture;
        private Texture2D panelTexture;

        /// <summary>
        /// Set when the game ends: whether it was won.
        /// </summary>
        protected bool _hasWon;

        public MiniGameScreen()
        {
        }

        public MiniGameScreen(string screenName, object owner, object data)
        {
            _screenName = screenName;
        }

        public bool HasWon
        {
            get { return _hasWon; }
        }

        /// <summary>
        /// Loads the session's current challenge and starts it.
        /// </summary>
        public override void LoadContent()
        {
            SessionManager.LoadChallenge();
            SessionManager.StartChallenge();
            mapArea = HudManager.MapArea;
            aButtonTexture = ContentCacheManager.GetHudTexture("ButtonABlueUp");
            panelTexture = ContentCacheManager.GetHudTexture("MenuPanel");
        }

        /// <summary>
        /// The game is over: the session's play stops, won or lost.
        /// </summary>
        protected void EndMiniGame(bool hasWon)
        {
            _hasWon = hasWon;
            SessionManager.SetGameState(SessionManager.GameStateOption.Complete);
        }

        /// <summary>
        /// At the end's prompt, Ok or a tap leaves the game for the mini games; true while the
        /// prompt is up.
        /// </summary>
        protected bool HandleEndGamePrompt()
        {
            if (!_isWaitingForUser)
                return false;
            if (InputManager.IsActionTriggered(InputManager.Action.Ok) || InputManager.IsTap)
            {
                AudioManager.PlayCue("Continue");
                _isWaitingForUser = false;
                ExitScreen();
                ScreenManager.AddScreen(new MiniGamesScreen());
            }
            return true;
        }

        /// <summary>
        /// The caption of the end on a panel in the middle of the map, as the HUD draws its
        /// messages, "Press (A) to Continue" under it.
        /// </summary>
        protected void DrawEndGamePrompt(string press, string toContinue)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont font = FontManager.GetFont(FontManager.HeaderFontIndex);
            string caption = _hasWon ? CAPTION_LEVEL_SURVIVED : CAPTION_LEVEL_LOSE;
            Vector2 size = font.MeasureString(caption);
            Vector2 position = new Vector2(mapArea.Center.X - size.X / 2, mapArea.Center.Y - size.Y / 2);
            float pressWidth = font.MeasureString(press + toContinue).X + font.LineSpacing;
            Vector2 pressPosition = new Vector2(mapArea.Center.X - pressWidth / 2, position.Y + 2 * font.LineSpacing);
            Vector2 buttonPosition = pressPosition + new Vector2(font.MeasureString(press).X, 0);
            ScreenManager.StartSpriteBatch();
            spriteBatch.Draw(panelTexture, new Rectangle((int)position.X - 24, (int)position.Y - 12, (int)size.X + 48, (int)size.Y + 24), Color.Black * 0.7f);
            spriteBatch.DrawString(font, caption, position, FontManager.HighlightColor);
            spriteBatch.DrawString(font, press, pressPosition, FontManager.HighlightColor);
            spriteBatch.Draw(aButtonTexture, new Rectangle((int)buttonPosition.X, (int)buttonPosition.Y, font.LineSpacing, font.LineSpacing), Color.White);
            spriteBatch.DrawString(font, toContinue, buttonPosition + new Vector2(font.LineSpacing, 0), FontManager.HighlightColor);
            ScreenManager.EndSpriteBatch();
        }
    }
}
