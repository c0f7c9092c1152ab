/*
 * Holds the state of the card memory mini game: the hidden towers, the chosen cards, guess limits,
 * the launcher and projectiles, and its win and lose captions. Init names the screen and calls
 * InitEvents, which subscribes the exit handler, so Init must run only once per instance or that
 * handler fires more than once. Several fields are static and shared by every instance. Pausing
 * goes through the session's gameplay screen rather than this one.
 */
#region Using Statements
using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

using MK.Managers;
using MK.Characters;
using MK.Common;
using Microsoft.Xna.Framework.Input.Touch;
using MK.Items;
using MK.Storage;
#endregion

namespace MK.Views
{

    public partial class MemoryGameScreen : MiniGameScreen, InputController
    {
        #region Fields

        protected const string MESSAGE_PRESS = "Press  ";
        protected const string MESSAGE_TO_CONTINUE = "  to Continue";

        protected Vector2 startMessagePosition;
        protected int startMessageWidth;

        #endregion

        #region Update / Draw

        bool areCardsLoaded = false;
        private int _maxSelections;
        private int _wrongGuesses;
        private int _maxGuesses;
        /// <summary>
        /// Static, like the tile position and projectile list below, so a value set by one game
        /// carries into the next instance.
        /// </summary>
        static private Point _selectedGameTilePoint = Point.Zero;

        protected int hasFocusAvailableCard = 0; // which card has focus
        /// <summary>
        /// -1 means no card is selected yet, while focus starts on card 0.
        /// </summary>
        protected int selectedAvailableCard = -1; // which card is currently selected

        protected List<HiddenTower> _selectedCards = new List<HiddenTower>();
        protected int hasFocusChosenCard = 0; // which card has focus
        protected int selectedChosenCard = 0; // which card is currently selected

        protected bool _isWaitingOnImpact;

        static private Vector2 selectedGameTilePosition;
        Treb launcher;
        static List<Projectile> _activeProjectiles = null;
        private float towerCardScale;
        List<HiddenTower> _hiddenTowers = new List<HiddenTower>();

        protected static string COUNTER_NAME_SHOW_WAIT = "SHOW_WAIT";
        protected int _showWaitThreshold = 1000;

        private Vector2 impactPosition;
        private ChallengeState.ChallengeStatusOption _challengeStatePriorToSaving;

        /// <summary>
        /// Overrides the base captions with this game's own win and loss messages.
        /// </summary>
        public override string CAPTION_LEVEL_SURVIVED { get { return "You Win! You matched all the Kardz!";  } }
        public override string CAPTION_LEVEL_LOSE{ get { return "Sorry, your memory could use work!";  } }

        /// <summary>
        /// Point on ScreenPositionMap of Selected GameTile.
        /// </summary>
        static public Point SelectedGameTilePoint
        {
            get { return _selectedGameTilePoint; }
        }

        /// <summary>
        /// Returns the list of hidden towers.
        /// </summary>
        public List<HiddenTower> HiddenTowers
        {
            get { return _hiddenTowers; }
        }

        protected override void Init()
        {
            _screenName = "GameplayScreen";
            InitEvents();
        }

        protected override void InitEvents()
        {
            // Each call adds another subscription, so a second Init would make
            // MemoryScreen_Exiting run twice on exit.
            Exiting += new EventHandler(MemoryScreen_Exiting);
        }


        void CardHasFocus(GameTime gameTime)
        {

        }

        #region Start/End Game Prompt Methods

        /// <summary>
        /// Waits on the user before the game ends.
        /// </summary>
        /// <param name="gameTime"></param>
        protected void StartEndGamePrompt(GameTime gameTime)
        {
            // Only raises the wait flag; gameTime is not used.
            _isWaitingForUser = true;
        }

        #endregion
        #region Static Methods

        protected static void ShowPauseMenu(GameTime gameTime)
        {
            // Static, so it pauses through the session's gameplay screen, never through this
            // instance.
            SessionManager.GamePlayScreen.ShowPauseScreen(gameTime);
        }

        #endregion

        #endregion
    }
}
