/*
 * A static front over one SessionManager instance that holds the profile, session, game state, id
 * counter and screen manager, plus cached HUD text. Start or StartNewSession must run before most
 * members, because many accessors dereference _instance without a check; Profile, CurrentSession
 * and ScreenManager return null instead. A challenge runs as LoadChallenge, which resets it and
 * loads each manager's content, then StartChallenge, which starts the managers, sets Started and
 * plays music. EndGame ends the managers and flushes gameplay content. Pausing and continuing
 * forward to the character and tower managers and set the session status.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;
using MK;
using MK.Storage;
using MK.Common;
using MK.Common.EventInput;
using MK.Items;
using MK.Views;
using RALLARIO.Common.Define.Content;
using RALLARIO.Common.Define;


namespace MK.Managers
{
    public partial class SessionManager
    {
        public const string _CURRENT_VERSION = "V1.0.0.24";

        public const string _CHEATPREFIX = "@!TFS!@";

        /// <summary>
        /// Game states: Inactive after EndGame and Started after StartChallenge. The other values
        /// are set through SetGameState.
        /// </summary>
        public enum GameStateOption
        {
            Inactive,
            Started,
            Complete,
            Resuming
        }

        private static Random random = new Random();
        public static Random Random
        {
            get { return random; }
        }

        /// <summary>
        /// The single instance behind the static members. Start and StartNewSession replace it,
        /// discarding the earlier instance's state.
        /// </summary>
        private static SessionManager _instance;

        public static bool IsCheat = false;

        private GameStateOption _gameState;
        /// <summary>
        /// The last id handed out. It starts at 0, so the first GetNextId call returns 1.
        /// </summary>
        private int nextId;
        private static bool _isActive;
        private static bool _isLoaded;

        // All gameplay data stored here.
        private ProfileState _profile;
        private static GameState _currentGame;
        private SessionState _currentSession;

        //game hud stuff
        private static string _gamePointText;
        private static string _gameEnergyText;
        private static string _gameCurrencyText;


        #region Constructors
        
        /// <summary>
        /// Building an instance ends and restarts the content cache, so cached content is dropped
        /// each time a session manager is created.
        /// </summary>
        private SessionManager(ScreenManager screenManager)
        {
            _screenManager = screenManager;
            ContentCacheManager.End();
            ContentCacheManager.Start(screenManager);
        }
        #endregion

        #region Accessors
        public static GameStateOption GameState
        {
            // Throws NullReferenceException if called before Start.
            get { return _instance._gameState; }
        }

        public static void SetGameState(GameStateOption gameState)
        {
            _instance._gameState = gameState;
        }

        /// <summary>
        /// Increments before returning, so ids run 1, 2, 3 for each instance; a new instance
        /// restarts the count.
        /// </summary>
        public static int GetNextId()
        {
            _instance.nextId++;
            return _instance.nextId;
        }

        public static bool IsActive
        {
            get { return _isActive; }
        }

        public static bool IsLoaded
        {
            get { return _isLoaded; }
        }

        /// <summary>
        /// CurrentStatus hands out the builder itself, so edits made through it show up in
        /// GetCurrentStatus.
        /// </summary>
        private static StringBuilder currentStatusSB = new StringBuilder();
        public static StringBuilder CurrentStatus
        {
            get { return currentStatusSB; }
        }

        public static string GetCurrentStatus()
        {
            return currentStatusSB.ToString();
        }

        /// <summary>
        /// Meta-logic - levels, scores, purchases - available between campaigns
        /// </summary>
        public static ProfileState Profile
        {
            get
            {
                if (_instance != null)
                {
                    return _instance._profile;
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Persistent data - part of game not associated with profile
        /// </summary>
        public static GameState CurrentGame
        {
            get
            {
                return _currentGame;
            }
        }


        /// <summary>
        /// This session info.
        /// </summary>
        public static SessionState CurrentSession
        {
            get
            {
                if (_instance != null)
                {
                    return _instance._currentSession;
                }
                else
                {
                    return null;
                }
            }
        }

        public static string GetGamePointText()
        {
            return _gamePointText;
        }

        /// <summary>
        /// Adds to the profile's current challenge points, so negative amounts subtract. It then
        /// refreshes the cached text so it matches the new total.
        /// </summary>
        public static void UpdateGamePoints(int amount)
        {
            _instance._profile.SessionStatus.CurrentChallenge.GamePoints += amount;
            _gamePointText =
                _instance._profile.SessionStatus.CurrentChallenge.GamePoints.ToString();
        }

        public static string GetGameEnergyText()
        {
            return _gameEnergyText;
        }

        public static void UpdateGameEnergy(int amount)
        {
            _instance._profile.SessionStatus.CurrentChallenge.GameEnergy += amount;
            _gameEnergyText =
                _instance._profile.SessionStatus.CurrentChallenge.GameEnergy.ToString();
        }

        /// <summary>
        /// Currency text is refreshed by UpdateGameCurrency, which StartChallenge calls with 0.
        /// </summary>
        public static string GetGameCurrencyText()
        {
            return _gameCurrencyText;
        }

        public static ScreenManager ScreenManager
        {
            get
            {
                if (_instance != null)
                {
                    return _instance._screenManager;
                }
                else
                {
                    return null;
                }
            }
        }

        public static void SetProfile(ProfileState profile)
        {
            _instance._profile = profile;
        }

        #endregion

        #region Session Management

        /// <summary>
        /// Start the session manager with the given screen manager.
        /// </summary>
        /// <param name="screenManager"></param>
        public static void Start(ScreenManager screenManager)
        {
           // Replaces any previous instance without ending it; StartNewSession ends the old
           // session first.
           _instance = new SessionManager(screenManager);
        }

        /// <summary>
        /// Set up a new session.
        /// </summary>
        public static void StartNewSession(ScreenManager screenManager)
        {
            ScreenManager.SetLoadingMessage("    Starting session");
            // The loading message is set before this null check, so it still appears when the call
            // then throws.
            if (screenManager == null)
                throw new ArgumentNullException("screenManager");
            // If there was an existing session or campaign, end it first.
            EndSession();
            // A new instance resets the id counter and game state. The new profile is resumed
            // after the session starts.
            _instance = new SessionManager(screenManager);
            _instance._profile = new ProfileState();
            // The session starts with no stage; the cast selects the Stage constructor overload.
            _instance._currentSession = new SessionState((Stage)null);
            _instance._currentSession.Start();
            _instance._profile.Resume();
            _isActive = true;

        }

 
		/// <summary>
		/// This overload, which takes a saved game, does nothing; the two-argument overload resumes
		/// the session only.
		/// </summary>
		public static void ResumeSession(SessionState savedSessionStatus, GameState savedGame, IScreenManager screenManager)
		{
		}

        public static void ResumeSession(SessionState savedSessionStatus, IScreenManager screenManager)
        {
            // A null saved session is ignored.
            if (savedSessionStatus != null)
            {
                savedSessionStatus.Resume();
            }
        }

        public static void PauseSession(GameTime gameTime)
        {
            // The status is set to Paused before the managers pause. ContinueSession mirrors this:
            // it resumes the managers first and sets InProgress last.
            CurrentSession.SetSessionStatus(SessionState.SessionStatusOption.Paused);
            CharacterManager.Pause(gameTime);
            TowerManager.Pause(gameTime);
        }

        public static void ContinueSession(GameTime gameTime)
        {
            CharacterManager.Continue(gameTime);
            TowerManager.Continue(gameTime);
            CurrentSession.SetSessionStatus(SessionState.SessionStatusOption.InProgress);
        }

        /// <summary>
        /// Works when no instance exists: only the state reset needs one. The music stops, and
        /// gameplay content is flushed after every manager has ended.
        /// </summary>
        public static void EndGame()
        {
            if (_instance != null)
            {
                _instance._gameState = GameStateOption.Inactive;
            }
            // Managers end in a fixed order: HUD, characters, towers, map, tiles (reset rather
            // than ended) and assists. The music stops after them.
            HudManager.End();
            CharacterManager.End();
            TowerManager.End();
            MapManager.End();
            TileManager.Reset();
            AssistManager.End();
            MediaPlayer.Stop();

            // Release temporary content, but don't touch the catalog content
            // because we'll probably still need it.
            ContentCacheManager.FlushGamePlay();
        }

        /// <summary>
        /// Call this before StartChallenge. It resets the challenge, then loads the starting map
        /// and the content for the HUD, towers, characters and assists.
        /// </summary>
        public static void LoadChallenge()
        {
            ScreenManager.SetLoadingMessage("  Loading Challenge");
            // Always reset the active session state
            CurrentSession.CurrentChallenge.Reset();

            ScreenManager.SetLoadingMessage("  Loading Game D'tails");
            MapManager.LoadContent(CurrentSession.CurrentChallenge.ChallengeData.StartingMapContentName, null);
            HudManager.LoadContent();
            TowerManager.LoadContent();
            CharacterManager.LoadContent();
            AssistManager.LoadContent();

        }

        public static void StartChallenge()
        {
            ScreenManager.SetLoadingMessage(" Starting Challenge");
            // The text is seeded from CurrentSession's challenge. UpdateGamePoints and
            // UpdateGameEnergy later read their totals from the profile's SessionStatus challenge.
            _gamePointText = CurrentSession.CurrentChallenge.GamePoints.ToString();
            _gameEnergyText = CurrentSession.CurrentChallenge.GameEnergy.ToString();
            UpdateGameCurrency(0);
            _instance._currentSession.StartChallenge();

            ScreenManager.SetLoadingMessage(" Starting Game D'tails");
            // Managers start in the order map, characters, towers, HUD. Assists start only when
            // the challenge data has assists.
            MapManager.Start();
            CharacterManager.Start();
            TowerManager.Start();
            HudManager.Start();
            if (CurrentSession.CurrentChallenge.ChallengeData.HasAssists)
            {
                AssistManager.Start();
            }
            // The state becomes Started only after the managers have started, just before the
            // music plays.
            _instance._gameState = GameStateOption.Started;
            PlayChallengeMusic();
        }


        public static bool HasMoreGroups
        {
            get
            {
                // Throws if no session exists, because CurrentSession then returns null.
                return CurrentSession.CurrentChallenge.HasMoreGroups;
            }
        }

        public static void ReleaseResources()
        {
            // Releases the profile's and the tower manager's resources, then flushes the temporary
            // cache entries.
            Profile.ReleaseResources();
            TowerManager.ReleaseResources();
            // Release screen managers content cache
            ContentCacheManager.FlushTemp();
        }
        #endregion
    }
}
