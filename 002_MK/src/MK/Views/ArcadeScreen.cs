/*
 * Part of the arcade mini-game screen. At Init it names the screen, connects its Exiting event and
 * subscribes a handler to CharacterManager's group activation. It exposes its shooters, line
 * markers and allowed attacker count to other code, and the collections it exposes are the
 * screen's own instances, so changes made through Shooters or LinePositions reach the screen
 * directly. Pausing goes through SessionManager.GamePlayScreen rather than this instance, and the
 * end-of-game prompt only raises a waiting flag.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;

using MK.Managers;
using MK.Common;
using MK.Items;
using MK.World;
using MK.Characters;
using MK.Storage;
using MK.Exceptions;

using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// StageWhisper main game logic
    /// </summary>
    public partial class ArcadeScreen : MiniGameScreen, CharacterAttackController, InputController
    {
        /// <summary>
        /// Both keep two spaces on the side where they would meet any text placed between them.
        /// </summary>
        protected const string MESSAGE_PRESS = "Press  ";
        protected const string MESSAGE_TO_CONTINUE = "  to Continue";

        protected Vector2 startMessagePosition;
        protected int startMessageWidth;

        List<Shooter> _arcadeShooters;

        protected int _originalCharacterCount;
        protected bool _waitingOnAttackersToLoad;
        protected int _startAttackThreshold;
        protected int _moveWaitThreshold;
        protected Direction _moveDirection = Direction.North;

        #region Initialization

        /// <summary>
        /// CAPTION_LEVEL_SURVIVED
        /// </summary>
        public override string CAPTION_LEVEL_SURVIVED { get { return "You Win! You Disapurred all the Monster Katz!"; } }

        /// <summary>
        /// CAPTION_LEVEL_LOSE
        /// </summary>
        public override string CAPTION_LEVEL_LOSE { get { return "Sorry, back to arcade boot-camp for you!";  } }

        public List<Shooter> Shooters
        {
            get { return _arcadeShooters; }
        }

        /// <summary>
        /// InitEvents is virtual, so a subclass that overrides it changes what Init connects to
        /// Exiting; the group subscription happens after it in either case.
        /// </summary>
        protected override void Init()
        {
            _screenName = "GameplayScreen";

            InitEvents();
            CharacterManager.SubscribeGroupActivated(HandleGroupActivated);
        }

        /// <summary>
        /// Init events
        /// </summary>
        protected override void InitEvents()
        {
            // Screen events
            Exiting += new EventHandler(ArcadeScreen_Exiting);
        }

        Dictionary<int, GameMarker> _linePositions;

        /// <summary>
        /// LinePositions
        /// </summary>
        public Dictionary<int, GameMarker> LinePositions
        {
            get { return _linePositions; }
        }

        protected static string COUNTER_NAME_START_ATTACK = "START_ATTACK";
        protected static string COUNTER_NAME_MOVE_WAIT = "MOVE_WAIT";
        int _advanceCounter;
        int _advanceCounterThreshold;
        Direction _nextUpDown;

        /// <summary>
        /// An enum field, so it starts at NotStarted, the first member of ChallengeStatusOption.
        /// </summary>
        ChallengeState.ChallengeStatusOption _challengeStatePriorToSaving;
        #endregion

        #region Update and Draw

        /// <param name="gameTime"></param>
        protected void StartEndGamePrompt(GameTime gameTime)
        {
            // Only raises _isWaitingForUser and does not read gameTime.
            _isWaitingForUser = true;
        }

        /// <param name="gameTime"></param>
        protected static void ShowPauseMenu(GameTime gameTime)
        {
            // Static, so it reaches the pause screen through SessionManager.GamePlayScreen rather
            // than through this screen.
            SessionManager.GamePlayScreen.ShowPauseScreen(gameTime);
        }

        /// <summary>
        /// GetAllowableAttackers
        /// </summary>
        /// <param name="gameTime"></param>
        /// <returns></returns>
        public int GetAllowableAttackers(GameTime gameTime)
        {
            // Returns the stored count whatever gameTime holds; it reads 0 until
            // _numberOfAllowedAttackers is set.
            return _numberOfAllowedAttackers;
        }

        protected int _numberOfAllowedAttackers;

        #endregion
    }
}
