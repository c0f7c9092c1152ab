using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Storage;
using MK.Views;
using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// The play of a challenge: its frames, its drawing, its end and the session's end.
    /// </summary>
    public partial class SessionManager
    {
        private ScreenManager _screenManager;

        /// <summary>
        /// The game time of the session's last update, the clock its managers count on.
        /// </summary>
        private static GameTime _currentTime = new GameTime();

        public static GameTime CurrentTime
        {
            get { return _currentTime; }
        }

        /// <summary>
        /// The screen the challenge is played on: the screen named "GameplayScreen".
        /// </summary>
        public static GameScreen GamePlayScreen
        {
            get { return ScreenManager["GameplayScreen"]; }
        }

        /// <summary>
        /// Takes the next group of katz of the current challenge; null when none is left.
        /// </summary>
        public static GroupRequirement NextGroup
        {
            get { return CurrentSession.CurrentChallenge.TakeNextGroup(); }
        }

        /// <summary>
        /// Adds the amount, which may be negative, to the challenge's coin and refreshes the text.
        /// </summary>
        public static void UpdateGameCurrency(int amount)
        {
            _instance._profile.SessionStatus.CurrentChallenge.GameCoin += amount;
            _gameCurrencyText =
                _instance._profile.SessionStatus.CurrentChallenge.GameCoin.ToString();
        }

        private static void PlayChallengeMusic()
        {
            string cueName = CurrentSession.CurrentChallenge.ChallengeData.MusicCueName;
            if (!String.IsNullOrEmpty(cueName))
            {
                AudioManager.PlayCue(cueName);
            }
        }

        /// <summary>
        /// A frame of the challenge: while it is on, the map, the katz (unless an assist holds
        /// them) and the towers run and the challenge checks its objectives; when they end it, it
        /// is complete, a win paying the water left as coin, the challenge's coin going to the
        /// player, and showing the awards, and the HUD takes it to its caption.
        /// </summary>
        public static void Update(GameTime gameTime)
        {
            _currentTime = gameTime;
            if (_instance._gameState == GameStateOption.Started)
            {
                MapManager.Update(gameTime);
                TileManager.Update(gameTime);
                if (AssistManager.CharacterAssistState != AssistManager.AssistStateOptions.PAUSE)
                    CharacterManager.Update(gameTime);
                TowerManager.Update(gameTime);

                ChallengeState challenge = CurrentSession.CurrentChallenge;
                challenge.Update(gameTime);
                if (challenge.Status == ChallengeState.ChallengeStatusOption.ObjectiveComplete
                    || challenge.Status == ChallengeState.ChallengeStatusOption.ObjectiveFailed
                    || challenge.Status == ChallengeState.ChallengeStatusOption.OutOfTime)
                {
                    bool hasWon = challenge.Status == ChallengeState.ChallengeStatusOption.ObjectiveComplete;
                    _instance._gameState = GameStateOption.Complete;
                    if (hasWon)
                    {
                        UpdateGameCurrency(TowerManager.AvailableWater);
                        Profile.Player.GameCoin += challenge.GameCoin;
                        TowerManager.StartShowAward(gameTime);
                    }
                    HudManager.Complete(gameTime, hasWon);
                }
            }
            HudManager.Update(gameTime);
        }

        /// <summary>
        /// Draws the map, the towers and the katz where the map lies on the screen, then the HUD.
        /// </summary>
        public static void Draw(GameTime gameTime)
        {
            ScreenManager screenManager = ScreenManager;
            SpriteBatch spriteBatch = screenManager.SpriteBatch;
            if (TileManager.Map != null)
            {
                Matrix mapMatrix = Matrix.CreateTranslation(TileManager.MapOriginPosition.X, TileManager.MapOriginPosition.Y, 0)
                    * screenManager.SpriteScaleMatrix;
                spriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, null, null, null, null, mapMatrix);
                MapManager.Draw(gameTime, spriteBatch);
                TowerManager.Draw(gameTime, spriteBatch);
                CharacterManager.Draw(gameTime, spriteBatch);
                spriteBatch.End();
            }
            screenManager.StartSpriteBatch();
            HudManager.Draw(gameTime, spriteBatch);
            screenManager.EndSpriteBatch();
        }

        /// <summary>
        /// Ends the session: a game still on ends first, then the session and the profile's.
        /// </summary>
        public static void EndSession()
        {
            if (_instance == null)
            {
                return;
            }
            if (_instance._gameState != GameStateOption.Inactive)
            {
                EndGame();
            }
            if (_instance._currentSession != null)
            {
                _instance._currentSession.End();
            }
            if (_instance._profile != null)
            {
                _instance._profile.EndSession();
            }
            _isActive = false;
            _isLoaded = false;
        }
    }
}
