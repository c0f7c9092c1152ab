/*
 * The splash mini game screen's state: card focus and selection, hits, misses and their limits,
 * target counts, and the names and thresholds of its control, show and hide wait counters, with
 * its win and lose captions. The show and hide waits each have a minimum and a maximum threshold.
 */
using System;
using System.Collections.Generic;
using MK.Characters;
using MK.Common;
using MK.Items;
using MK.Storage;
using Microsoft.Xna.Framework;
using MK.Managers;
using Microsoft.Xna.Framework.Audio;

namespace MK.Views
{
    public partial class SplashGameScreen : MiniGameScreen, InputController
    {
        private System.Random _random;
        private bool areCardsLoaded;
        private int _maxSelections;
        private int _hits;
        private int _misses;
        private int _maxMisses;
        protected int hasFocusAvailableCard;
        protected int selectedAvailableCard;
        protected List<GameCharacter> _shownCharacters;
        protected int hasFocusChosenCard;
        protected int selectedChosenCard;
        protected int _maxTargets;
        protected int _requiredHits;
        private static Vector2 selectedGameTilePosition;
        private float towerCardScale;
        private List<ClaimItem> _claimItems;

        /// <summary>
        /// Counter names are static, so all splash screens share them.
        /// </summary>
        protected static string COUNTER_NAME_CONTROL_WAIT = "CONTROL_WAIT";
        protected int _controlWaitThreshold;
        protected static string COUNTER_NAME_SHOW_WAIT = "SHOW_WAIT";
        protected int _showWaitMinThreshold;
        protected int _showWaitMaxThreshold;
        protected static string COUNTER_NAME_HIDE_WAIT = "HIDE_WAIT";
        protected int _hideWaitMinThreshold;
        protected int _hideWaitMaxThreshold;

        private ChallengeState.ChallengeStatusOption _challengeStatePriorToSaving;

        /// <summary>
        /// Puts the selected tile at Point.Zero once, when the type is first used; being static it
        /// is shared by every splash screen.
        /// </summary>
        static SplashGameScreen()
        {
            _selectedGameTilePoint = Point.Zero;
        }

        static public Point SelectedGameTilePoint
        {
            get { return _selectedGameTilePoint; }
        }
        public override string CAPTION_LEVEL_SURVIVED
        {
            get { return "You Win!  You Splashed the Monster Katz"; }
        }


        public override string CAPTION_LEVEL_LOSE
        {
            get { return "Why don't you try again?!"; }
        }


		
    }
}
