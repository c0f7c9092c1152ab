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
        private static AnimatingSpriteContent _upArrowAssistSprite;
        private static AnimatingSpriteContent _dnArrowAssistSprite;
        /// <summary>
        /// The game tiles a kard or DaBomb must be dropped on; empty when any tile will do.
        /// </summary>
        private static Rectangle _HUDRequireTowerDropArea;

        private const string _EVENT_TOWER_DROPPED = "TowerDropped";
        private const string _EVENT_DABOMB_SELECTED = "DaBombSelected";
        private const string _EVENT_DABOMB_DROPPED = "DaBombDropped";
        private const int _ARROW_SIZE = 32;

        private static Texture2D _messagePanel;
        private static int _towerCountAtStep;
        private static Point _droppedTowerTile;
        private static bool _isMessageDrawn;

        /// <summary>
        /// Readies a challenge's assists: no checkpoints and no messages yet, and the HUD lets
        /// the player select and drop anything.
        /// </summary>
        public static void LoadContent()
        {
            _checkPoints = new List<AssistCheckPoint>();
            _assistMessageLines = new List<string>();
            _counters = new ThresholdCounters();
            _counters.Add(COUNTER_NAME_MESSAGE_WAIT, handleMessageWaitStop);
            _assistStep = 0;
            _isComplete = false;
            _isWaitingOnMessage = false;
            _isWaitingOnUser = false;

            _HUDAllowBombSelect = true;
            _HUDAllowTowerSelect = true;
            _HUDAllowTileSelect = true;
            _HUDAllowTowerDrop = true;
            _HUDRequireTowerSelectIndex = -1;
            _HUDRequireCaptureWind = false;
            _HUDRequireDropWind = false;
            _HUDRequireTowerDropArea = Rectangle.Empty;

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
            if (!GameOptionsManager.Options.AssistsOn)
                return;

            string level = SessionManager.CurrentSession.CurrentChallenge.ChallengeData.Name;
            switch (level)
            {
                case "T.1":
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_0);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_1);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_2);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_3, AssistStateOptions.WAIT_ON_USER_INPUT, _EVENT_TOWER_DROPPED);
                    addInfo(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_4);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_5, AssistStateOptions.WAIT_ON_RESTRICTED_USER_INPUT, _EVENT_DABOMB_SELECTED);
                    addEvent(level, _ASSIST_MESSAGE_LEVEL_T_1_STEP_5, AssistStateOptions.GUIDING_USER_INPUT, _EVENT_DABOMB_DROPPED);
                    break;
            }
            if (_checkPoints.Count == 0)
                return;

            _state = StateOptions.ACTIVE;
            _isActive = true;
            _assistsOn = true;
            startStep(0, SessionManager.CurrentTime);
        }

        /// <summary>
        /// The message of the step at hand, or null when none shows.
        /// </summary>
        public static string CurrentMessage
        {
            get { return _isActive && !_isComplete ? _assistMessageLines[_assistStep] : null; }
        }

        private static void addInfo(string level, string message)
        {
            AssistCheckPoint checkPoint = newCheckPoint(level, message, AssistStateOptions.INFO);
            checkPoint.CompletionTrigger = CheckPointStateTriggerOptions.TIMED;
            checkPoint.CompletionTimedTrigger.Duration = System.Math.Max(1000, message.Split(' ').Length * _messageWaitPerWord * 2);
            _checkPoints.Add(checkPoint);
        }

        private static void addEvent(string level, string message, AssistStateOptions hudState, string eventName)
        {
            AssistCheckPoint checkPoint = newCheckPoint(level, message, hudState);
            checkPoint.CompletionTrigger = CheckPointStateTriggerOptions.EVENT;
            checkPoint.CompletionEventTrigger.Event = eventName;
            _checkPoints.Add(checkPoint);
        }

        /// <summary>
        /// Each checkpoint is named by its step and leads on to the next one.
        /// </summary>
        private static AssistCheckPoint newCheckPoint(string level, string message, AssistStateOptions hudState)
        {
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

        /// <summary>
        /// The step begins: the HUD allows only what it asks, and a timed step waits on its
        /// message.
        /// </summary>
        private static void startStep(int step, GameTime gameTime)
        {
            _assistStep = step;
            AssistCheckPoint checkPoint = _checkPoints[step];
            _HUDAssistState = checkPoint.HUDAssistState;
            _userInputAssistState = checkPoint.UserInputAssistState;
            _towerCountAtStep = TowerManager.ActiveTowers.Count;

            string eventName = checkPoint.CompletionEventTrigger.Event;
            bool isRestricted = checkPoint.CompletionTrigger == CheckPointStateTriggerOptions.EVENT;
            _HUDAllowTowerSelect = !isRestricted || eventName == _EVENT_TOWER_DROPPED;
            _HUDAllowBombSelect = !isRestricted || eventName == _EVENT_DABOMB_SELECTED;
            _HUDAllowTileSelect = !isRestricted || eventName != _EVENT_DABOMB_SELECTED;
            _HUDAllowTowerDrop = !isRestricted || eventName != _EVENT_DABOMB_SELECTED;
            _HUDRequireTowerDropArea = eventName == _EVENT_DABOMB_DROPPED && isRestricted
                ? new Rectangle(_droppedTowerTile.X, _droppedTowerTile.Y, 1, 1) : Rectangle.Empty;

            _isWaitingOnMessage = checkPoint.CompletionTrigger == CheckPointStateTriggerOptions.TIMED;
            _isWaitingOnUser = isRestricted;
            _counters.Stop(COUNTER_NAME_MESSAGE_WAIT);
        }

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
            if (!_isActive || _isComplete)
                return;

            AssistCheckPoint checkPoint = _checkPoints[_assistStep];
            bool isDone = false;
            if (checkPoint.CompletionTrigger == CheckPointStateTriggerOptions.TIMED)
            {
                // The message's wait counts while it shows; a banner over it starts the wait again.
                if (!_isMessageDrawn)
                    _counters.Stop(COUNTER_NAME_MESSAGE_WAIT);
                else if (_isWaitingOnMessage && !_counters.IsCounting(COUNTER_NAME_MESSAGE_WAIT))
                    _counters.Start(COUNTER_NAME_MESSAGE_WAIT, gameTime, checkPoint.CompletionTimedTrigger.Duration);
                _isMessageDrawn = false;
                _counters.Update(gameTime);
                isDone = !_isWaitingOnMessage;
            }
            else
            {
                switch (checkPoint.CompletionEventTrigger.Event)
                {
                    case _EVENT_TOWER_DROPPED:
                        isDone = TowerManager.ActiveTowers.Count > _towerCountAtStep;
                        if (isDone)
                            _droppedTowerTile = TowerManager.ActiveTowers[TowerManager.ActiveTowers.Count - 1].GameTile;
                        break;
                    case _EVENT_DABOMB_SELECTED:
                        isDone = TowerManager.IsBombSelected;
                        break;
                    case _EVENT_DABOMB_DROPPED:
                        isDone = TowerManager.IsDaBombDropped || TowerManager.GetTowerAt(_droppedTowerTile) == null;
                        break;
                }
            }
            if (!isDone)
                return;

            checkPoint.IsComplete = true;
            _checkPoints[_assistStep] = checkPoint;
            int next = _checkPoints.FindIndex(delegate(AssistCheckPoint item) { return item.CheckPointName == checkPoint.SuccessCheckpointName; });
            if (next >= 0)
            {
                startStep(next, gameTime);
                return;
            }
            _isComplete = true;
            _isWaitingOnMessage = false;
            _isWaitingOnUser = false;
            _HUDAssistState = AssistStateOptions.NONE;
            _HUDAllowBombSelect = true;
            _HUDAllowTowerSelect = true;
            _HUDAllowTileSelect = true;
            _HUDAllowTowerDrop = true;
            _HUDRequireTowerDropArea = Rectangle.Empty;
        }

        /// <summary>
        /// The message of the step above the map; the up arrow points at what the step asks to
        /// use, the down arrow at the tile the drop must go to.
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            string message = CurrentMessage;
            if (message == null)
                return;

            SpriteFont font = FontManager.GetFont(FontManager.DescriptionFontIndex);
            Vector2 size = font.MeasureString(message);
            _legendPosition = new Vector2(640 - size.X / 2, 150);
            _isMessageDrawn = true;
            spriteBatch.Draw(_messagePanel, new Rectangle((int)_legendPosition.X - 16, (int)_legendPosition.Y - 8, (int)size.X + 32, (int)size.Y + 16), Color.Black * 0.7f);
            spriteBatch.DrawString(font, message, _legendPosition, FontManager.HighlightColor);

            if (!_isWaitingOnUser)
                return;
            string eventName = _checkPoints[_assistStep].CompletionEventTrigger.Event;
            if (eventName == _EVENT_DABOMB_SELECTED)
            {
                Rectangle area = HudManager.DaBombSelectionArea;
                _upArrowAssistSpritePosition = new Vector2(area.Center.X - _ARROW_SIZE / 2, area.Bottom + 4);
                drawArrow(_upArrowAssistSprite, spriteBatch, _upArrowAssistSpritePosition);
            }
            if (!_HUDRequireTowerDropArea.IsEmpty)
            {
                Point tileSize = TileManager.Map.ScaledGameTileSize;
                Vector2 tile = TileManager.MapOriginPosition + TileManager.GetPosition(_HUDRequireTowerDropArea.Location);
                _dnArrowAssistSpritePosition = new Vector2(tile.X + tileSize.X / 2 - _ARROW_SIZE / 2, tile.Y - _ARROW_SIZE - 4);
                drawArrow(_dnArrowAssistSprite, spriteBatch, _dnArrowAssistSpritePosition);
            }
        }

        private static void drawArrow(AnimatingSpriteContent sprite, SpriteBatch spriteBatch, Vector2 position)
        {
            if (sprite == null || sprite.Texture == null)
                return;
            sprite.Draw(spriteBatch, position, Color.Gold, (float)_ARROW_SIZE / sprite.Texture.Width, SpriteEffects.None);
        }
    }
}
