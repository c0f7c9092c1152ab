/*
 * Builds a list of assist checkpoints for the current challenge's level, each kept at the same
 * index as its message line, and walks the player through them one step at a time. LoadContent
 * resets the shared static state and must run before Start, which fills the list and begins step
 * 0. Update runs each frame: it decides whether the current step is done, by its message timer or
 * by what TowerManager shows, and moves to the checkpoint its success or failure name points at.
 * Each step sets the HUD allow and require flags and pauses the characters while input is held to
 * the step. Draw shows the message and arrows toward what the step asks for.
 */
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using MK.Common;
using MK.Items;

using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// AssistManager: readying and starting the assists of a challenge, its checkpoints, and
    /// drawing their messages and arrows.
    /// </summary>
    public partial class AssistManager
    {
        #region Fields
        /// <summary>
        /// Arrow sprites drawn by drawArrow; their textures are set in LoadContent.
        /// </summary>
        private static AnimatingSpriteContent _upArrowAssistSprite;
        private static AnimatingSpriteContent _dnArrowAssistSprite;
        /// <summary>
        /// The game tiles a kard or DaBomb must be dropped on; empty when any tile will do.
        /// </summary>
        private static Rectangle _HUDRequireTowerDropArea;

        /// <summary>
        /// Event names a checkpoint's CompletionEventTrigger.Event is matched against in startStep,
        /// Update and Draw.
        /// </summary>
        private const string _EVENT_TOWER_DROPPED = "TowerDropped";
        private const string _EVENT_DABOMB_SELECTED = "DaBombSelected";
        private const string _EVENT_DABOMB_DROPPED = "DaBombDropped";
        private const string _EVENT_KARD_DROPPED = "KardDropped";
        private const string _EVENT_WIND_CAPTURED = "WindCaptured";
        private const string _EVENT_WIND_DROPPED = "WindDropped";
        private const string _EVENT_KARD_TURNED = "KardTurned";
        /// <summary>
        /// Context names that getArea turns into the tiles a drop must go to.
        /// </summary>
        private const string _AREA_SOURCE = "Source";
        private const string _AREA_MILL = "Mill";
        private const string _AREA_DROPPED = "Dropped";
        private const string _AREA_LANES = "Lanes";
        /// <summary>
        /// Drawn width of an arrow in pixels; drawArrow scales each texture to it.
        /// </summary>
        private const int _ARROW_SIZE = 32;

        private static Texture2D _messagePanel;
        /// <summary>
        /// ActiveTowers count at the last check, so Update can see a tower added since then.
        /// </summary>
        private static int _towerCountAtStep;
        /// <summary>
        /// Tile of the last tower a step saw placed; kept across steps so a later step with the
        /// Dropped context can point at it.
        /// </summary>
        private static Point _droppedTowerTile;
        /// <summary>
        /// The wind seen flying at the last Update of a wind capture step; null at the start of
        /// each step.
        /// </summary>
        private static Wind _flyingWind;
        #endregion

        #region Load and Start
        /// <summary>
        /// Readies a challenge's assists: no checkpoints and no messages yet, and the HUD lets
        /// the player select and drop anything.
        /// </summary>
        public static void LoadContent()
        {
            // Resets every list, flag and counter, so a second challenge starts with no
            // checkpoints from the one before. The counter's stop handler is what ends a timed
            // step's wait.
            _checkPoints = new List<AssistCheckPoint>();
            _assistMessageLines = new List<string>();
            _counters = new ThresholdCounters();
            _counters.Add(COUNTER_NAME_MESSAGE_WAIT, handleMessageWaitStop);
            _assistStep = 0;
            _isComplete = false;
            _isWaitingOnMessage = false;
            _isWaitingOnUser = false;
            freeHUD();

            _messagePanel = ContentCacheManager.GetHudTexture("AssistPanel");
            _upArrowAssistSprite = new AnimatingSpriteContent();
            _upArrowAssistSprite.Texture = ContentCacheManager.GetHudTexture("UpArrowAssist");
            _dnArrowAssistSprite = new AnimatingSpriteContent();
            _dnArrowAssistSprite.Texture = ContentCacheManager.GetHudTexture("DnArrowAssist");
        }

        /// <summary>
        /// The assists of the challenge start, when the options have them on: the checkpoints of
        /// the challenge's level, from its messages, the first of them waiting.
        /// </summary>
        public static void Start()
        {
            // With assists off nothing is built, and no step starts.
            if (!GameOptionsManager.Options.AssistsOn)
                return;

            string level = SessionManager.CurrentSession.CurrentChallenge.ChallengeData.Name;
            // Each case adds checkpoints in order; a checkpoint's name is its index in the list,
            // and that index is also the index of its message line.
            switch (level)
            {
                case "1.1":
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_0);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_1, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_KARD_DROPPED, "WindMill", _AREA_SOURCE);
                    addWindEvents(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_2, _ASSIST_MESSAGE_LEVEL_1_1_STEP_2_RETRY, _ASSIST_MESSAGE_LEVEL_1_1_STEP_3);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_4);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_WAIT, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_KARD_DROPPED, "WaterPistol", null);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_6);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_8);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_1_STEP_9, AssistStateOptions.WAIT_ON_USER_INPUT, _EVENT_KARD_DROPPED, "WaterPistol", null);
                    break;
                case "1.2":
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_0, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_KARD_DROPPED, "WindMill", _AREA_SOURCE);
                    addWindEvents(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_1, _ASSIST_MESSAGE_LEVEL_1_2_STEP_1_RETRY, _ASSIST_MESSAGE_LEVEL_1_2_STEP_1);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_2);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_3);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_4);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_5);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_6, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_KARD_DROPPED, "Trebuchet", _AREA_LANES);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_7);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_8, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_KARD_DROPPED, "WaterPistol", _AREA_LANES);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_9);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_2_STEP_10);
                    break;
                case "1.3":
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_3_STEP_0);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_1_3_STEP_1);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_1_3_STEP_2, AssistStateOptions.WAIT_ON_USER_INPUT, _EVENT_DABOMB_DROPPED, null, null);
                    break;
                case "M.1":
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_M_1_STEP_0);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_M_1_STEP_1);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_M_1_STEP_2, AssistStateOptions.WAIT_ON_USER_INPUT, _EVENT_KARD_TURNED, null, null);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_M_1_STEP_3);
                    break;
                case "T.1":
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_0);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_1);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_2);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_3, AssistStateOptions.WAIT_ON_RESTRICTED_USER_INPUT, _EVENT_TOWER_DROPPED, null, null);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_4);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_5, AssistStateOptions.WAIT_ON_RESTRICTED_USER_INPUT, _EVENT_DABOMB_SELECTED, null, null);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_5, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_DABOMB_DROPPED, null, _AREA_DROPPED);
                    break;
            }
            // A level with no case here gets no checkpoints, and Start returns without turning the
            // assists on.
            if (_checkPoints.Count == 0)
                return;

            _state = StateOptions.ACTIVE;
            _isActive = true;
            _assistsOn = true;
            // Step 0 begins at the session's current time, so its katz pause and kard selection
            // happen before the first Update.
            startStep(0, SessionManager.CurrentTime);
        }
        #endregion

        #region Properties
        /// <summary>
        /// The message of the step at hand, or null when none shows.
        /// </summary>
        public static string CurrentMessage
        {
            // Reads the message line at the same index as the step at hand; after the last step
            // nothing shows.
            get { return _isActive && !_isComplete ? _assistMessageLines[_assistStep] : null; }
        }
        #endregion

        #region Checkpoints
        private static void addInfo(string level, string message)
        {
            AssistCheckPoint checkPoint = newCheckPoint(level, message, AssistStateOptions.INFO);
            checkPoint.CompletionTrigger = CheckPointStateTriggerOptions.TIMED;
            // The wait grows with the words in the message, split on single spaces, with 1000 as
            // the floor. With a per-word wait of 300, a three-word message gives 900, raised to
            // 1000; an eight-word message gives 2400.
            checkPoint.CompletionTimedTrigger.Duration = System.Math.Max(1000, message.Split(' ').Length * _messageWaitPerWord);
            _checkPoints.Add(checkPoint);
        }

        /// <summary>
        /// A step done by the event; its source names the kard it asks for, its context the
        /// tiles the drop must go to.
        /// </summary>
        private static void addEvent(string level, string message, AssistStateOptions hudState, string eventName, string source, string context)
        {
            // Both assist states take hudState, and the step names the next step as its success.
            AssistCheckPoint checkPoint = newCheckPoint(level, message, hudState);
            checkPoint.CompletionTrigger = CheckPointStateTriggerOptions.EVENT;
            checkPoint.CompletionEventTrigger.Event = eventName;
            checkPoint.CompletionEventTrigger.EventSource = source;
            checkPoint.CompletionEventTrigger.EventContext = context;
            _checkPoints.Add(checkPoint);
        }

        /// <summary>
        /// Capture the wind, then drop it on the mill; a wind that flies by fails the capture,
        /// and the retry asks again until one is captured.
        /// </summary>
        private static void addWindEvents(string level, string capture, string retry, string drop)
        {
            // Index the capture checkpoint will get; the retry gets step + 1 and the drop step +
            // 2.
            int step = _checkPoints.Count;
            addEvent(level, capture, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_WIND_CAPTURED, null, null);
            addEvent(level, retry, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_WIND_CAPTURED, null, null);
            addEvent(level, drop, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_WIND_DROPPED, null, _AREA_MILL);
            AssistCheckPoint checkPoint = _checkPoints[step];
            // Capture goes to the drop on success and to the retry on failure. In level 1.1 this
            // is called at step 2: capture is 1.1.2, retry 1.1.3, drop 1.1.4, so 1.1.2 leads to
            // 1.1.4 or to 1.1.3.
            checkPoint.SuccessCheckpointName = level + "." + (step + 2);
            checkPoint.FailedCheckpointName = level + "." + (step + 1);
            // The changed checkpoint is written back into the list at its index.
            _checkPoints[step] = checkPoint;
            checkPoint = _checkPoints[step + 1];
            // The retry fails back to itself, so it repeats until a wind is captured; its success
            // name, step + 2, is already the drop.
            checkPoint.FailedCheckpointName = level + "." + (step + 1);
            _checkPoints[step + 1] = checkPoint;
        }

        /// <summary>
        /// Each checkpoint is named by its step and leads on to the next one.
        /// </summary>
        private static AssistCheckPoint newCheckPoint(string level, string message, AssistStateOptions hudState)
        {
            // The list count before the add becomes the step's name, so names run 0, 1, 2 in
            // order. The last checkpoint's success name points one past the end; Update finds no
            // match there and ends the assists.
            int step = _checkPoints.Count;
            AssistCheckPoint checkPoint = new AssistCheckPoint();
            checkPoint.LevelName = level;
            checkPoint.CheckPointName = level + "." + step;
            checkPoint.SuccessCheckpointName = level + "." + (step + 1);
            checkPoint.HUDAssistState = hudState;
            checkPoint.UserInputAssistState = hudState;
            _assistMessageLines.Add(message);
            return checkPoint;
        }
        #endregion

        #region Steps
        /// <summary>
        /// The step begins. A restricted or guiding step lets the HUD do only what it asks: its
        /// kard selected, DaBomb, or the wind, dropped on the tiles it names; a timed step waits
        /// on its message.
        /// </summary>
        private static void startStep(int step, GameTime gameTime)
        {
            // _assistStep also picks the message line CurrentMessage and Draw show.
            _assistStep = step;
            AssistCheckPoint checkPoint = _checkPoints[step];
            _HUDAssistState = checkPoint.HUDAssistState;
            _userInputAssistState = checkPoint.UserInputAssistState;
            // The tower count is taken now, so only towers placed during this step count for a
            // drop event.
            _towerCountAtStep = TowerManager.ActiveTowers.Count;
            _flyingWind = null;

            string eventName = checkPoint.CompletionEventTrigger.Event;
            // Finds the chosen kard whose text is the step's event source. When one is found it is
            // selected for the player, since a restricted step does not let the HUD select towers.
            _HUDRequireTowerSelectIndex = TowerManager.ChosenCards.FindIndex(delegate(Card card) { return card.Text == checkPoint.CompletionEventTrigger.EventSource; });
            if (_HUDRequireTowerSelectIndex >= 0)
                TowerManager.SelectTowerCard(gameTime, _HUDRequireTowerSelectIndex);
            // Guiding and restricted waiting steps both hold the HUD; INFO and plain waiting steps
            // leave it free.
            bool isRestricted = _HUDAssistState == AssistStateOptions.WAIT_ON_RESTRICTED_USER_INPUT || _HUDAssistState == AssistStateOptions.GUIDING_USER_INPUT;
            // While the HUD is held to the step, the katz wait too.
            setCharacterAssistState(gameTime, isRestricted ? AssistStateOptions.PAUSE : AssistStateOptions.NONE);
            // On a restricted step, tower select is open only for a tower drop and bomb select
            // only for a DaBomb selection. Tile select and drop are open on every event but the
            // DaBomb selection.
            _HUDAllowTowerSelect = !isRestricted || eventName == _EVENT_TOWER_DROPPED;
            _HUDAllowBombSelect = !isRestricted || eventName == _EVENT_DABOMB_SELECTED;
            _HUDAllowTileSelect = !isRestricted || eventName != _EVENT_DABOMB_SELECTED;
            _HUDAllowTowerDrop = !isRestricted || eventName != _EVENT_DABOMB_SELECTED;
            _HUDRequireCaptureWind = isRestricted && eventName == _EVENT_WIND_CAPTURED;
            _HUDRequireDropWind = isRestricted && eventName == _EVENT_WIND_DROPPED;
            // The drop area comes from the step's context; a step with no context gets an empty
            // area, so any tile will do.
            _HUDRequireTowerDropArea = getArea(checkPoint.CompletionEventTrigger.EventContext);

            // Exactly one of the two waits is set by the step's trigger.
            _isWaitingOnMessage = checkPoint.CompletionTrigger == CheckPointStateTriggerOptions.TIMED;
            _isWaitingOnUser = checkPoint.CompletionTrigger == CheckPointStateTriggerOptions.EVENT;
            // The message counter stops here so Update starts it again with this step's duration;
            // without it a new timed step could end on the old count.
            _counters.Stop(COUNTER_NAME_MESSAGE_WAIT);
        }

        /// <summary>
        /// Pauses or resumes the characters only when the state crosses into or out of PAUSE, so
        /// back-to-back restricted steps do not pause them twice.
        /// </summary>
        private static void setCharacterAssistState(GameTime gameTime, AssistStateOptions state)
        {
            if (state == AssistStateOptions.PAUSE && _characterAssistState != AssistStateOptions.PAUSE)
                CharacterManager.Pause(gameTime);
            else if (state != AssistStateOptions.PAUSE && _characterAssistState == AssistStateOptions.PAUSE)
                CharacterManager.Continue(gameTime);
            _characterAssistState = state;
        }

        /// <summary>
        /// The tiles a context names: the first source not yet tapped, the wind mill that needs
        /// wind, the kard dropped in an earlier step, or the lanes in front of the home base.
        /// </summary>
        private static Rectangle getArea(string context)
        {
            // Stays at (-1, -1) when no case finds a tile, including a null context, and then the
            // area is empty.
            Point tile = new Point(-1, -1);
            switch (context)
            {
                case _AREA_SOURCE:
                    // The first active source with no tower on its tile; once every source has
                    // one, the area is empty.
                    TowerSource source = TowerManager.ActiveTowerSources.Find(delegate(TowerSource item) { return TowerManager.GetTowerAt(item.GameTile) == null; });
                    if (source != null)
                        tile = source.GameTile;
                    break;
                case _AREA_MILL:
                    // The first active tower that is a SourceTap needing wind.
                    GameItem mill = TowerManager.ActiveTowers.Find(delegate(GameItem item) { return item is SourceTap && ((SourceTap)item).NeedsWind; });
                    if (mill != null)
                        tile = mill.GameTile;
                    break;
                case _AREA_DROPPED:
                    tile = _droppedTowerTile;
                    break;
                case _AREA_LANES:
                    // A fixed band of columns 2 to 4, leaving off the first and last map rows.
                    // With a map 9 rows high it covers rows 1 to 7.
                    return new Rectangle(2, 1, 3, TileManager.Map.MapData.MapDimensions.Y - 2);
            }
            return tile.X < 0 ? Rectangle.Empty : new Rectangle(tile.X, tile.Y, 1, 1);
        }
        #endregion

        #region Update
        /// <summary>
        /// The counter's stop handler: it ends the wait, and the next Update then finds the timed
        /// step done.
        /// </summary>
        private static void handleMessageWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            _isWaitingOnMessage = false;
        }

        /// <summary>
        /// The step is done when its message has been read, or when the player did what it asks;
        /// then its success checkpoint follows, and after the last the HUD is free.
        /// </summary>
        public static void Update(GameTime gameTime)
        {
            // Nothing happens before Start has made the assists active, or after the last step.
            if (!_isActive || _isComplete)
                return;

            // isFailed can only be set by a wind capture step; every other step either is done or
            // waits.
            AssistCheckPoint checkPoint = _checkPoints[_assistStep];
            bool isDone = false;
            bool isFailed = false;
            if (checkPoint.CompletionTrigger == CheckPointStateTriggerOptions.TIMED)
            {
                // The message's wait counts while it shows; a banner over it starts the wait again.
                if (HudManager.IsWaitingOnBanner)
                    _counters.Stop(COUNTER_NAME_MESSAGE_WAIT);
                else if (_isWaitingOnMessage && !_counters.IsCounting(COUNTER_NAME_MESSAGE_WAIT))
                    _counters.Start(COUNTER_NAME_MESSAGE_WAIT, gameTime, checkPoint.CompletionTimedTrigger.Duration);
                // A stopped counter is started again on a later Update with the full duration, so
                // the message's time is counted once the banner goes.
                _counters.Update(gameTime);
                isDone = !_isWaitingOnMessage;
            }
            else
            {
                switch (checkPoint.CompletionEventTrigger.Event)
                {
                    case _EVENT_TOWER_DROPPED:
                    case _EVENT_KARD_DROPPED:
                        // The newest tower counts as placed only if the list grew since the last
                        // check.
                        GameItem placed = TowerManager.ActiveTowers.Count > _towerCountAtStep ? TowerManager.ActiveTowers[TowerManager.ActiveTowers.Count - 1] : null;
                        string kard = checkPoint.CompletionEventTrigger.EventSource;
                        // A kard asked onto a source is no longer asked once no source is free.
                        isDone = (placed != null && (kard == null || placed.ItemContent.Name == kard))
                            || (checkPoint.CompletionEventTrigger.EventContext == _AREA_SOURCE && getArea(_AREA_SOURCE).IsEmpty);
                        // The count is taken again each Update, so a wrong kard dropped once is
                        // not looked at a second time.
                        _towerCountAtStep = TowerManager.ActiveTowers.Count;
                        if (isDone && placed != null)
                            _droppedTowerTile = placed.GameTile;
                        else if (_assistMessageLines[_assistStep] == _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_WAIT || _assistMessageLines[_assistStep] == _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_DROP)
                            _assistMessageLines[_assistStep] = TowerManager.SelectedTowerCard.CanChoose && TowerManager.SelectedTowerCard.CanSelect
                                ? _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_DROP : _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_WAIT;
                        break;
                    case _EVENT_WIND_CAPTURED:
                        // Done as soon as a wind is captured. A failure needs a wind seen flying
                        // at the last Update and none flying now, so the first Update of a step
                        // never fails.
                        isDone = TowerManager.CapturedWind != null;
                        Wind flying = TowerManager.ActiveWind.Find(delegate(Wind wind) { return !wind.IsDropped; });
                        isFailed = !isDone && _flyingWind != null && flying == null;
                        _flyingWind = flying;
                        break;
                    case _EVENT_WIND_DROPPED:
                        isDone = TowerManager.CapturedWind == null;
                        break;
                    case _EVENT_KARD_TURNED:
                        MemoryGameScreen memory = SessionManager.GamePlayScreen as MemoryGameScreen;
                        // Done once any hidden kard of the memory screen is shown; on any other
                        // screen the step never completes.
                        isDone = memory != null && memory.HiddenTowers.Exists(delegate(HiddenTower card) { return card.IsShown; });
                        break;
                    case _EVENT_DABOMB_SELECTED:
                        isDone = TowerManager.IsBombSelected;
                        break;
                    case _EVENT_DABOMB_DROPPED:
                        // Also done when the step names a drop area and the tower dropped in an
                        // earlier step is no longer on its tile.
                        isDone = TowerManager.IsDaBombDropped || (_HUDRequireTowerDropArea != Rectangle.Empty && TowerManager.GetTowerAt(_droppedTowerTile) == null);
                        break;
                }
            }
            if (isFailed)
            {
                // Restarts at the checkpoint named as the failure; for a wind capture this is the
                // retry step.
                startStep(_checkPoints.FindIndex(delegate(AssistCheckPoint item) { return item.CheckPointName == checkPoint.FailedCheckpointName; }), gameTime);
                return;
            }
            if (!isDone)
                return;

            checkPoint.IsComplete = true;
            // The completed checkpoint is written back to the list at its index.
            _checkPoints[_assistStep] = checkPoint;
            // The next step is found by name, not by index plus one, so a wind capture can skip
            // over its retry.
            int next = _checkPoints.FindIndex(delegate(AssistCheckPoint item) { return item.CheckPointName == checkPoint.SuccessCheckpointName; });
            if (next >= 0)
            {
                startStep(next, gameTime);
                return;
            }
            // Past the last step the assists are complete: the characters move again and the HUD
            // is free.
            _isComplete = true;
            _isWaitingOnMessage = false;
            _isWaitingOnUser = false;
            _HUDAssistState = AssistStateOptions.NONE;
            setCharacterAssistState(gameTime, AssistStateOptions.NONE);
            freeHUD();
        }

        /// <summary>
        /// The HUD lets the player select and drop anything, anywhere.
        /// </summary>
        private static void freeHUD()
        {
            // Lets the player select and drop anything, anywhere; used before the first step and
            // after the last.
            _HUDAllowBombSelect = true;
            _HUDAllowTowerSelect = true;
            _HUDAllowTileSelect = true;
            _HUDAllowTowerDrop = true;
            _HUDRequireTowerSelectIndex = -1;
            _HUDRequireCaptureWind = false;
            _HUDRequireDropWind = false;
            _HUDRequireTowerDropArea = Rectangle.Empty;
        }
        #endregion

        #region Draw
        /// <summary>
        /// The message of the step above the map; the up arrow points at what the step asks to
        /// use, the down arrow at the tile the drop must go to.
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            string message = CurrentMessage;
            if (message == null)
                return;

            // The message is centred on x 640, half the 1280 virtual width, at y 150. The panel
            // reaches 16 past each side and 8 above and below: a message 400 wide starts at 440 on
            // a panel from 424 that is 432 wide.
            SpriteFont font = FontManager.GetFont(FontManager.DescriptionFontIndex);
            Vector2 size = font.MeasureString(message);
            _legendPosition = new Vector2(640 - size.X / 2, 150);
            spriteBatch.Draw(_messagePanel, new Rectangle((int)_legendPosition.X - 16, (int)_legendPosition.Y - 8, (int)size.X + 32, (int)size.Y + 16), Color.Black * 0.7f);
            spriteBatch.DrawString(font, message, _legendPosition, FontManager.HighlightColor);

            // Arrows show only on event steps; a timed step shows just its message.
            if (!_isWaitingOnUser)
                return;
            string eventName = _checkPoints[_assistStep].CompletionEventTrigger.Event;
            Rectangle area = Rectangle.Empty;
            // The DaBomb selection takes the up arrow before a required kard slot.
            if (eventName == _EVENT_DABOMB_SELECTED)
                area = HudManager.DaBombSelectionArea;
            else if (_HUDRequireTowerSelectIndex >= 0)
                area = HudManager.getSlotArea(_HUDRequireTowerSelectIndex);
            if (!area.IsEmpty)
            {
                // The up arrow is centred under the area, with half its height over the area's
                // bottom edge.
                _upArrowAssistSpritePosition = new Vector2(area.Center.X - _ARROW_SIZE / 2, area.Bottom - _ARROW_SIZE / 2);
                drawArrow(_upArrowAssistSprite, spriteBatch, _upArrowAssistSpritePosition);
            }

            Point tileSize = TileManager.Map.ScaledGameTileSize;
            Vector2 at = Vector2.Zero;
            // A flying wind takes the down arrow before the drop area, and the drop area is lit in
            // gold only when no wind flies.
            if (_flyingWind != null)
                at = TileManager.MapOriginPosition + _flyingWind.Position;
            else if (!_HUDRequireTowerDropArea.IsEmpty)
            {
                at = TileManager.MapOriginPosition + TileManager.GetPosition(_HUDRequireTowerDropArea.Location);
                spriteBatch.Draw(_messagePanel, new Rectangle((int)at.X, (int)at.Y, _HUDRequireTowerDropArea.Width * tileSize.X, _HUDRequireTowerDropArea.Height * tileSize.Y), Color.Gold * 0.25f);
            }
            // A zero position means there is nothing to point at, so no down arrow is drawn.
            if (at != Vector2.Zero)
            {
                // Centred on the tile and raised above it by the arrow's size plus 4.
                _dnArrowAssistSpritePosition = new Vector2(at.X + tileSize.X / 2 - _ARROW_SIZE / 2, at.Y - _ARROW_SIZE - 4);
                drawArrow(_dnArrowAssistSprite, spriteBatch, _dnArrowAssistSpritePosition);
            }
        }

        private static void drawArrow(AnimatingSpriteContent sprite, SpriteBatch spriteBatch, Vector2 position)
        {
            if (sprite == null || sprite.Texture == null)
                return;
            // Scaled so the texture's width is _ARROW_SIZE: a texture 64 wide draws at 0.5.
            sprite.Draw(spriteBatch, position, Color.Gold, (float)_ARROW_SIZE / sprite.Texture.Width, SpriteEffects.None);
        }
        #endregion
    }
}
