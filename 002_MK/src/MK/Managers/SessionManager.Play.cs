using System;
using System.Collections.Generic;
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

        /// <summary>
        /// The music of the theme chosen in the options, or the challenge's own where none is.
        /// </summary>
        private static void PlayChallengeMusic()
        {
            string cueName = CurrentSession.CurrentChallenge.ChallengeData.MusicCueName;
            ThemeContent theme = (ScreenManager.Game.Content.Load<GameConfiguration>("Content\\GameConfiguration").Themes ?? new List<ThemeContent>())
                .Find(t => t.Name == GameOptionsManager.Options.GetMusicThemeName());
            if (theme != null)
            {
                cueName = theme.CueName;
            }
            if (!String.IsNullOrEmpty(cueName))
            {
                AudioManager.PlayMusic(cueName);
            }
        }

        /// <summary>
        /// A frame of the challenge: while it is on, the map, the katz (unless an assist holds
        /// them) and the towers run and the challenge checks its objectives; when they end it, it
        /// is complete, a win paying the water left as coin and showing the awards, the HUD takes
        /// it to its caption, and a win's coin, the collars claimed then included, goes to the
        /// player.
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
                        TowerManager.StartShowAward(gameTime);
                    }
                    HudManager.Complete(gameTime, hasWon);
                    // The HUD claims the collars left on the map into the challenge's coin first.
                    HudManager.Update(gameTime);
                    if (hasWon)
                        Profile.Player.GameCoin += challenge.GameCoin;
                    return;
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
