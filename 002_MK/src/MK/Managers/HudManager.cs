/*
 * Static HUD state for a play session: panel positions, card scales, reclaim and message timers,
 * banner and radar flags, and completion status. Every member is static, so all callers share one
 * set of values. End clears the activity, input, auto-reclaim and tank-message flags, sets the
 * complete flag and drops the panel texture references. Complete marks the level as completing and
 * turns auto-reclaim on only for a win. Load restores part of this state from a binary stream in a
 * fixed order, which must match whatever wrote it.
 */
using System;
using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using MK.Characters;
using MK.Items;
using MK.Common.EventInput;
using MK.Storage;
using MK;
using MK.Common;
using MK.Views;
using System.Xml;
using System.Xml.Serialization;
using RALLARIO.Common.Define.Content;
using RALLARIO.Common.Define;

namespace MK.Managers
{
	public partial class HudManager 
    {
        #region Local "final" constants

        /// <summary>
        /// Captions for the level outcomes. The conserved caption holds a {0} placeholder after a
        /// dollar sign, to be filled by string formatting with an amount.
        /// </summary>
        private const String CAPTION_LEVEL_SURVIVED = "You survived but not a drop left in the ground";
        private const String CAPTION_LEVEL_CONSERVED = "You saved water; ${0} for you!";
        private const String CAPTION_LEVEL_LOSE = "MONSTER KATZ Rule!  Better luck next time...";
        private const String CAPTION_LEVEL_OVERRUN = "You've been overrun by MONSTER KATZ!";

        /// <summary>
        /// Fixed limits: eight tower choices and five lanes.
        /// </summary>
        private const int MAX_TOWERSTOCHOOSE = 8;
        private const int MAX_LANES = 5;

        /// <summary>
        /// Defines an array of strings containing the different warnings that may appear when a HERD Alert occurs.
        /// </summary>
        public static readonly string[] BANNER_HERD_ALERT = { "HERD Alert!!!", "OH NO! HERD Alert!!!", "Get ready!!! HERD Alert!!!", "Incoming HERD, grab your tools!" };

        #endregion

        #region Initialized in the code

        /// <summary>
        /// One shared Random for the HUD, created once so that repeated calls draw from the same
        /// sequence instead of reseeding.
        /// </summary>
        private static Random random = new Random();
        public static Random Random
        {
            get { return random; }
        }

        /// <summary>
        /// End sets it to false; Load restores it from the saved stream.
        /// </summary>
        protected static bool _isActive;

        #endregion

        #region Local member variables

        /// <summary>
        /// Input gate; End clears it together with the active flag.
        /// </summary>
        protected static bool _allowInput;		// allow user input

        protected static bool _drawTankDestroyMessage;

        /// <summary>
        /// Complete turns auto-reclaim on only for a win. It can also be set through AutoReclaim,
        /// is restored by Load and is cleared by End.
        /// </summary>
        protected static bool _autoReclaim;

        protected static int _reclaimedAmount;

        /// <summary>
        /// Slot count, restored by Load.
        /// </summary>
        protected static int _maxSlots;

        protected static bool _isReclaimPanelShowing;

        /// <summary>
        /// Index into BANNER_HERD_ALERT used by drawHerdAlertBanner. It must stay between 0 and 3,
        /// or the array access throws.
        /// </summary>
        protected static int _herdAlertBannerIndex = 0;

        #endregion

        #region Position variables

        private static Vector2 _mapOffset;
        private static Vector2 topPanelPosition;
        private static Vector2 bottomPanelPosition;
        private static Vector2 menuPanelPosition;

        private static Vector2 _nextSlotPosition;
        private static Vector2 towerSelectionPanelPosition;
        private static Vector2 selectedTowerPosition;
        private static Vector2 daBombSelectionPanelPosition;
        private static Vector2 selectedGameTilePosition;
        private static Vector2 tankPosition;

        private static Vector2 levelPanelPosition;

        private static Vector2 availableEnergyPosition;
        private static Vector2 availableEnergyTextPosition;

        private static Vector2 progressPanelPosition;

        private static Vector2 reclaimedCurrencyPosition;
        private static Vector2 reclaimedCurrencyTextPosition;

        private static Vector2 reclaimedEnergyPosition;
        private static Vector2 reclaimedEnergyTextPosition;

        private static int _reclaimPanelMoveAmount;
        private static Vector2 reclaimedPanelDefaultPosition;
        private static Vector2 reclaimedPanelPosition;
        private static Vector2 reclaimPointPosition;

        /// <summary>
        /// Tower card scales. availableCardScale is set through SetAvailableCardScale, and Load
        /// restores both scales.
        /// </summary>
        private static float availableCardScale;
        private static float chosenCardScale;

        private static Vector2 _towerCardOffset;

        #endregion

        #region Movements

        /// <summary>
        /// Named threshold counters for the HUD timers. Load replaces this object with a new one
        /// before reading its saved state.
        /// </summary>
        protected static ThresholdCounters _counters;
        private static string COUNTER_NAME_RECLAIMED_PANEL_SHOW = "RECLAIMED_PANEL_SHOW";
        /// <summary>
        /// Default threshold of 400 for the reclaimed panel show counter.
        /// </summary>
        private static int _reclaimedPanelShowThreshold = 400;
        /// <summary>
        /// Opening flag for the reclaimed panel; HideReclaimPanel clears it.
        /// </summary>
        private static bool _isReclaimedPanelOpening;
        protected static string COUNTER_NAME_SCROLL_WAIT = "SCROLL_WAIT";
        protected static bool _isWaitingOnScroll;

        private static bool _isRadarActive;
        private static string COUNTER_NAME_RADAR_WAIT = "RADAR_WAIT";

        private static int _radarMarqueePositionX;
        private static string COUNTER_NAME_RADAR_MARQUEE_MOVE = "RADAR_MARQUEE_MOVE";
        private static float radarScaleX;
        private static float radarScaleY;
        private static bool _drawHerdAlertBanner;
        private static bool _isWaitingOnBanner;
        private static string COUNTER_NAME_BANNER_WAIT = "BANNER_WAIT";
        private static int _bannerWaitThreshold;
        private static bool _isWaitingOnMessage;
        private static string COUNTER_NAME_MESSAGE_WAIT = "MESSAGE_WAIT";
        private static int _messageWaitPerWord = 250;

        #endregion

        #region Serialized Data

        /// <summary>
        /// Restored by Load as the last field it reads.
        /// </summary>
        protected static bool _areTowersSelected;

        /// <summary>
        /// Completion happens in two stages: Complete sets _isCompleting, and End later sets
        /// _isComplete.
        /// </summary>
        protected static bool _isCompleting;
        protected static bool _isComplete;
        protected static bool _hasWon;

        #endregion

        #region Properties

        public static bool AutoReclaim
        {
            get { return _autoReclaim; }
            set { _autoReclaim = value; }
        }

        public static int ReclaimedAmount
        {
            get { return _reclaimedAmount; }
        }

        /// <summary>
        /// Overwrites the reclaimed amount rather than adding to it.
        /// </summary>
        public static void SetReclaimedAmount(int reclaimedAmount)
        {
            _reclaimedAmount = reclaimedAmount;
        }

        public static Point SelectedGameTilePoint
        {
            get { return _selectedGameTilePoint; }
        }

        /// <summary>
        /// Stores the selected tile point; Load also overwrites it from a save.
        /// </summary>
        public static void SetSelectedGameTilePoint(Point gameTilePoint)
        {
            _selectedGameTilePoint = gameTilePoint;
        }

        public static Vector2 MapOffset
        {
            get
            {
                return HudManager._mapOffset;
            }
        }

        public static Rectangle MapArea
        {
            get
            {
                return HudManager.mapArea;
            }
        }




        public static Texture2D MenuPanel
        {
            get
            {
                return HudManager.menuPanel;
            }
        }

        public static Vector2 MenuPanelPosition
        {
            get
            {
                return HudManager.menuPanelPosition;
            }
        }

        public static Vector2 NextSlotPosition
        {
            get
            {
                return HudManager._nextSlotPosition;
            }
        }

        public static Vector2 TowerSelectionPanelPosition
        {
            get
            {
                return HudManager.towerSelectionPanelPosition;
            }
        }

        public static Texture2D TowerSelectionPanel
        {
            get
            {
                return HudManager.towerSelectionPanel;
            }
        }

        public static Vector2 SelectedGameTilePosition
        {
            get
            {
                return HudManager.selectedGameTilePosition;
            }
        }

        public static Vector2 AvailableEnergyPosition
        {
            get
            {
                return HudManager.availableEnergyPosition;
            }
        }

        public static Texture2D AvailableEnergyPanel
        {
            get
            {
                return HudManager.availableEnergyPanel;
            }
        }

        /// <summary>
        /// Auto-properties with private setters, kept separate from the reclaimedPanelPosition and
        /// reclaimPointPosition fields.
        /// </summary>
        public static Vector2 ReclaimPanelPosition
        {
            get; private set;
        }

        public static Vector2 ReclaimPointPosition
        {
            get; private set;
        }

        public static void SetAvailableCardScale(float scale)
        {
            availableCardScale = scale;
        }


        public static float AvailableCardScale
        {
            get
            {
                return availableCardScale;
            }
        }

        /// <summary>
        /// Only stops the panel from opening; this method neither moves the panel nor resets its
        /// counter.
        /// </summary>
        private static void HideReclaimPanel()
        {
            _isReclaimedPanelOpening = false;
        }

        public static bool IsWaitingOnBanner
        {
            get
            {
                return _isWaitingOnBanner;
            }
        }

        public static bool IsWaitingOnMessage
        {
            get
            {
                return _isWaitingOnMessage;
            }
        }

        /// <summary>
        /// Turns off input and auto-reclaim and marks the HUD complete, then drops the texture
        /// references. The textures are not disposed here, so whatever loaded them still owns them.
        /// </summary>
        public static void End()
        {
            // _isCompleting and _hasWon are left unchanged, so HasWon still reports the outcome
            // after End.
            _isActive = false;
            _allowInput = false;
            _autoReclaim = false;
            _isComplete = true;
            _drawTankDestroyMessage = false;

            if (topPanelOverlay != null)
            {
                topPanelOverlay = null;
            }

            if (topPanelUnderlay != null)
            {
                topPanelUnderlay = null;
            }

            if (bottomPanelOverlay != null)
            {
                bottomPanelOverlay = null;
            }

            if (bottomPanelUnderlay != null)
            {
                bottomPanelUnderlay = null;
            }

            if (menuPanel != null)
            {
                menuPanel = null;
            }

            if (towerSelectionPanel != null)
            {
                towerSelectionPanel = null;
            }

            if (daBombSelectionPanel != null)
            {
                daBombSelectionPanel = null;
            }

            if (levelPanel != null)
            {
                levelPanel = null;
            }

            if (availableEnergyPanel != null)
            {
                availableEnergyPanel = null;
            }
            if (slotTexture != null)
            {
                slotTexture = null;
            }
        }

        /// <summary>
        /// Delegates to the game play screen held by SessionManager, which must be set before this
        /// is called.
        /// </summary>
        protected static void ShowPauseMenu(GameTime gameTime)
        {
            SessionManager.GamePlayScreen.ShowPauseScreen(gameTime);
        }

        protected static void drawHerdAlertBanner(SpriteBatch spriteBatch)
        {
            // Picks the banner text by _herdAlertBannerIndex and draws it in HeaderFont through
            // drawHUDMessage, passing a fixed 3500 argument.
            drawHUDMessage(spriteBatch, FontManager.GetFont("HeaderFont"), BANNER_HERD_ALERT[_herdAlertBannerIndex], 3500);
        }

        #endregion

        #region Completing and Completed

        public static bool IsCompleting
        {
            get
            {
                return _isCompleting;
            }
        }

        public static bool IsComplete
        {
            get
            {
                return _isComplete;
            }
        }

        public static bool HasWon
        {
            get
            {
                return _hasWon;
            }
        }

        /// <summary>
        /// This only starts completion; _isComplete stays false until End runs. A win turns
        /// auto-reclaim on, and a loss turns it off.
        /// </summary>
        public static void Complete(GameTime gameTime, bool hasWon)
        {
            _autoReclaim = hasWon;
            _isCompleting = true;
            _hasWon = hasWon;
        }

        #endregion

        #region Load and Save
        public static void Load(BinaryReader reader)
        {
                  // The leading string is read only to advance the stream, and its value is not
                  // checked. The fields that follow must be read in exactly the order they were
                  // written.
                  string checkString = reader.ReadString();
                _isActive = reader.ReadBoolean();
                _autoReclaim = reader.ReadBoolean();
                // The point comes back through PointState, X first and then Y.
                _selectedGameTilePoint = PointState.Load(reader);
                _mapOffset = Vector2State.Load(reader);
                HudManager._viewOffset = RectangleState.Load(reader);
                mapArea = RectangleState.Load(reader);
                selectedGameTilePosition = Vector2State.Load(reader);
                _maxSlots = reader.ReadInt32();
                availableCardScale = reader.ReadSingle();
                chosenCardScale = reader.ReadSingle();
                // A new counters object replaces any existing one, so counters that were running
                // before the load are discarded.
                _counters = new ThresholdCounters();
                _counters.Load(reader);
                // This is the last value read, so anything saved after it would stay unread in the
                // stream.
                _areTowersSelected = reader.ReadBoolean();
                return;
        }

        /// <summary>
        /// Both XML methods are empty; here the HUD state is read only from the binary stream.
        /// </summary>
        public static void Load(XmlReader xmlReader)
        {
        }

        public static void Save(XmlWriter writer)
        {
        }
        #endregion
    }
}
