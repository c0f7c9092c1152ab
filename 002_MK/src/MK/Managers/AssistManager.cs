/*
 * Holds the tutorial assist state for the levels as static fields, so every caller shares one
 * copy: the hint texts for each level and step, the on/off switch, the overall state, the per-area
 * assist states and the HUD permissions that other code reads through get-only properties.
 * SetAssists flips the switch on its own. End closes an assist session by marking it complete,
 * switching assists off, reopening HUD selection, clearing the wind and drop-area requirements and
 * releasing the arrow sprites. AssistCheckPoint and its two trigger structs describe a step: what
 * completes it, which checkpoint follows success, failure or timeout, and the state each area
 * takes.
 */
using System.Collections.Generic;

using System.Xml;
using System.Xml.Serialization;



using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

using MK.Common;
using MK.Items;
using MK.Storage;
using MK.Views;

using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// AssistManager
    /// </summary>
    public partial class AssistManager
    {
        #region HUD Instructions
        /// <summary>
        /// Assist indexes for the level 1.1 hints about pistol distance and about needing more wind
        /// or pistols; the four values are distinct, so each picks out one hint.
        /// </summary>
        private const int _ASSIST_INDEX_LEVEL_1_1_TOO_CLOSE = 10;
        private const int _ASSIST_INDEX_LEVEL_1_1_TOO_FAR = 11;
        private const int _ASSIST_INDEX_LEVEL_1_1_MORE_WIND = 8;
        private const int _ASSIST_INDEX_LEVEL_1_1_MORE_PISTOL = 9;

        // Level 1.1
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_0 = "First you need a Wind Mill.  It's already selected.";
        /// <summary>
        /// The level 1.1 messages walk through the Wind Mill, wind capture and drop, the Water Tank
        /// and the Water Pistol; the RETRY, WAIT, DROP, TOO_CLOSE and TOO_FAR texts are alternates
        /// within a step.
        /// </summary>
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_1 = "Drop the Wind Mill on the water puddle.";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_2 = "Good!  Now capture the wind as it flys by.";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_2_RETRY = "If you miss the wind, another will be along soon.";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_3 = "Drop the wind on the Wind Mill to start collecting water and generating power";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_4 = "The Water Tank generates Whisper energy used to power your defenses";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_WAIT = "You need to wait for the Water Pistol to be ready and for enough energy to be generated.";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_5_DROP = "You have enough power for the Water Pistol and it is ready; drop it on an open tile.";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_6 = "Great Job!  Your first line of defense is ready!";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_6_TOO_CLOSE = "Your Water Pistol might be a little close to be effective...";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_6_TOO_FAR = "Your Water Pistol might be a little far to be effective...";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_8 = "Keep your Wind Mill going with wind";
        private const string _ASSIST_MESSAGE_LEVEL_1_1_STEP_9 = "Drop another Water Pistol to keep the Monster Katz from getting to your Water Tank";

        // Level 1.2
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_0 = "Place your Wind Mill on the water puddle";
        /// <summary>
        /// Level 1.2 repeats the Wind Mill and wind steps, then introduces the Trebuchet against
        /// flying Monster Katz and the collecting of collars.
        /// </summary>
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_1 = "Good!  Now capture the wind as it flys by as you did before and drop on the Wind Mill.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_1_RETRY = "Remember, if you miss the wind, another will be along soon.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_2 = "Most defenses require water so keep the windmills going to fill the Water Tank.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_3 = "If the tank gets full, the tank will stop generating power. If the tank runs out...well,that would be bad...";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_4 = "The pistol cannot hit flying Monster Katz";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_5 = "The Trebuchet is a good defense against flying Monster Katz";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_6 = "When your Trebuchet is ready, drop it on the highlighted tiles.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_7 = "Good! Remember to keep your Wind Mill going with wind; Purple wind lasts longer than white.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_8 = "When your Water Pistol is ready, drop it on the highlighted tiles to build up your defenses.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_9 = "Great job!  You will want to place another defense when it is available.";
        private const string _ASSIST_MESSAGE_LEVEL_1_2_STEP_10 = "Collect the collars from Monster Katz when they disapurr.";

        // Level 1.3
        private const string _ASSIST_MESSAGE_LEVEL_1_3_STEP_0 = "If you see a wind, a windmill might need it";
        /// <summary>
        /// Level 1.3 and the later tutorials share the DaBomb reclaim text, but the button named
        /// differs: Y here, and X in the T.1 and 1.8 steps.
        /// </summary>
        private const string _ASSIST_MESSAGE_LEVEL_1_3_STEP_1 = "You can reclaim resources with DaBomb.";
        private const string _ASSIST_MESSAGE_LEVEL_1_3_STEP_2 = "Press Y to select DaBomb and then drop it on an item to reclaim.";

        // Level M.1.1
        private const string _ASSIST_MESSAGE_LEVEL_M_1_STEP_0 = "Match all Kardz to win the level.";
        /// <summary>
        /// The 7 in this message is fixed text and is not read from any setting in this class.
        /// </summary>
        private const string _ASSIST_MESSAGE_LEVEL_M_1_STEP_1 = "You only have 7 wrong guesses";
        private const string _ASSIST_MESSAGE_LEVEL_M_1_STEP_2 = "Select a Kard to turn it over";
        private const string _ASSIST_MESSAGE_LEVEL_M_1_STEP_3 = "Match two Kardz to win some coin and clear them off.";

        // Level 1.2.Tutorial
        private const string _ASSIST_MESSAGE_LEVEL_T_1_STEP_0 = "The guys from R&D have taken control of the Kardz selector for this level.";
        private const string _ASSIST_MESSAGE_LEVEL_T_1_STEP_1 = "The Water Pump is planned to replace the Windmill later but R&D want you to try it now.";
        private const string _ASSIST_MESSAGE_LEVEL_T_1_STEP_2 = "The Water Pump does not require wind to pump water.";
        private const string _ASSIST_MESSAGE_LEVEL_T_1_STEP_3 = "A new Kard will be tumbled in every time you place one on a tile";
        private const string _ASSIST_MESSAGE_LEVEL_T_1_STEP_4 = "You can reclaim resources with DaBomb.";
        private const string _ASSIST_MESSAGE_LEVEL_T_1_STEP_5 = "Press X to select DaBomb and then drop it on an item to reclaim.";

        // Level 1.8
        private const string _ASSIST_MESSAGE_LEVEL_1_8_STEP_0 = "The rest of the field has been cleared.";
        /// <summary>
        /// Level 1.8 adds moving through the field with the LT and RT triggers.
        /// </summary>
        private const string _ASSIST_MESSAGE_LEVEL_1_8_STEP_1 = "Use LT and RT (Trigger) buttons to move left and right through the field.";
        private const string _ASSIST_MESSAGE_LEVEL_1_8_STEP_2 = "You can reclaim resources with DaBomb.";
        private const string _ASSIST_MESSAGE_LEVEL_1_8_STEP_3 = "Press X to select DaBomb and then drop it on an item to reclaim.";

        /// <summary>
        /// Labels for the btnLB and btnRB controls; btnRBText carries no text.
        /// </summary>
        private const string btnLBText = "- Select Kardz -";
        private const string btnRBText = "";
        #endregion

        #region Properties
        /// <summary>
        /// Static, so every caller shares this one list of message lines.
        /// </summary>
        static List<string> _assistMessageLines;
        /// <summary>
        /// Off by default; SetAssists sets it either way, and End turns it off.
        /// </summary>
        protected static bool _assistsOn = false;
        /// <summary>
        /// Initialized to INACTIVE explicitly because the enum's default value is UNKNOWN; End
        /// returns it to INACTIVE.
        /// </summary>
        static StateOptions _state = StateOptions.INACTIVE;
        /// <summary>
        /// A shared checkpoint list; as a static reference with no initializer, it is null until
        /// assigned.
        /// </summary>
        protected static List<AssistCheckPoint> _checkPoints;
        /// <summary>
        /// Starts false, and End sets it false again.
        /// </summary>
        protected static bool _isActive = false;

        /// <summary>
        /// StateOptions
        /// </summary>
        public enum StateOptions
        {
            /// <summary>
            /// UNKNOWN is the first member, with value 0, so it is what default(StateOptions)
            /// gives.
            /// </summary>
            UNKNOWN,
            INACTIVE,
            ACTIVE,
            RESUMING
        }

        /// <summary>
        /// AssistStateOptions
        /// </summary>
        public enum AssistStateOptions
        {
            /// <summary>
            /// NONE comes first, with value 0, so a new AssistCheckPoint has every area state at
            /// NONE until set.
            /// </summary>
            NONE, 
            INFO,
            PAUSE,
            IDLE,
            WAIT_ON_USER_INPUT,
            WAIT_ON_RESTRICTED_USER_INPUT,
            GUIDING_USER_INPUT
        }
        
        /// <summary>
        /// Only the character state has a getter in this class, and End resets only that one; the
        /// user input, audio, tower and HUD states keep their values through End.
        /// </summary>
        protected static AssistStateOptions _userInputAssistState = AssistStateOptions.NONE; // Controls joystick player input for the games
        protected static AssistStateOptions _audioAssistState = AssistStateOptions.NONE; // Game speech and voice-over, some sound effects
        protected static AssistStateOptions _characterAssistState = AssistStateOptions.NONE; // Controlls character ai for the games
        protected static AssistStateOptions _towerAssistState = AssistStateOptions.NONE; // Controls tower maintenence and state for the games
        protected static AssistStateOptions _HUDAssistState = AssistStateOptions.NONE; // Controls the HUD display for the games

        /// <summary>
        /// AssistsOn
        /// </summary>
        public static bool AssistsOn
        {
            get { return _assistsOn; }
        }

        /// <summary>
        /// SetAssists
        /// </summary>
        /// <param name="onOff"></param>
        public static void SetAssists(bool onOff)
        {
            // Changes only the switch; the HUD permissions, the state and the step keep their
            // values.
            _assistsOn = onOff;
        }

        /// <summary>
        /// CharacterAssistState
        /// </summary>
        public static AssistStateOptions CharacterAssistState
        {
            // Reads NONE after End.
            get { return _characterAssistState; }
        }

        /// <summary>
        /// As static fields, the bools start false and the index starts at 0, so unless other code
        /// sets them, all three selections read as disallowed before End runs. End turns tower,
        /// bomb and tile select on and clears both wind requirements, but it leaves
        /// _HUDAllowTowerDrop and _HUDRequireTowerSelectIndex unchanged.
        /// </summary>
        protected static bool _HUDAllowTowerSelect;
        protected static bool _HUDAllowBombSelect;
        protected static bool _HUDAllowTileSelect; 
        protected static int _HUDRequireTowerSelectIndex;
        protected static bool _HUDAllowTowerDrop;
        protected static bool _HUDRequireCaptureWind;
        protected static bool _HUDRequireDropWind;

        /// <summary>
        /// HUDAllowTowerSelect
        /// </summary>
        public static bool HUDAllowTowerSelect
        {
            get { return _HUDAllowTowerSelect; }
        }

        /// <summary>
        /// HUDAllowBombSelect
        /// </summary>
        public static bool HUDAllowBombSelect
        {
            get { return _HUDAllowBombSelect; }
        }

        /// <summary>
        /// AllowTileSelect
        /// </summary>
        public static bool HUDAllowTileSelect
        {
            get { return _HUDAllowTileSelect; }
        }

        /// <summary>
        /// RequireTowerSelect
        /// </summary>
        public static int HUDRequireTowerSelectIndex
        {
            get { return _HUDRequireTowerSelectIndex; }
        }

        /// <summary>
        /// AllowTowerDrop
        /// </summary>
        public static bool HUDAllowTowerDrop
        {
            get { return _HUDAllowTowerDrop; }
        }

        /// <summary>
        /// RequireTower DropArea Rectangle
        /// </summary>
        public static Rectangle HUDRequireTowerDropArea
        {
            // Returns Rectangle.Empty after End.
            get { return _HUDRequireTowerDropArea; }
        }

        /// <summary>
        /// RequireCaptureWind
        /// </summary>
        public static bool HUDRequireCaptureWind
        {
            get { return _HUDRequireCaptureWind; }
        }

        /// <summary>
        /// RequireDropWind
        /// </summary>
        public static bool HUDRequireDropWind
        {
            get { return _HUDRequireDropWind; }
        }

        /// <summary>
        /// End
        /// </summary>
        public static void End()
        {
            // Puts every flag back to its out-of-assist value in one step; calling End again
            // repeats the same assignments, and the null checks below skip sprites that are
            // already released.
            _state = StateOptions.INACTIVE;
            _characterAssistState = AssistStateOptions.NONE;
            _isActive = false;
            // IsComplete reports true from here on, so callers polling it see the assist as
            // finished.
            _isComplete = true;
            _isWaitingOnMessage = false;
            _isWaitingOnUser = false;
            _assistsOn = false;

            // Reopens bomb, tower and tile selection and clears the wind and drop-area
            // requirements that the HUD getters report.
            _HUDAllowBombSelect = true;
            _HUDAllowTowerSelect = true;

            _HUDAllowTileSelect = true;
            _HUDRequireCaptureWind = false;
            _HUDRequireDropWind = false;
            _HUDRequireTowerDropArea = Rectangle.Empty;

            // The texture reference is cleared before the sprite reference so that both are let
            // go; the null check lets End run when the sprite was never made or is already
            // released.
            if (_upArrowAssistSprite != null)
            {
                _upArrowAssistSprite.Texture = null;
                _upArrowAssistSprite = null;
            }
            // The same release for the down-arrow sprite.
            if (_dnArrowAssistSprite != null)
            {
                _dnArrowAssistSprite.Texture = null;
                _dnArrowAssistSprite = null;
            }
        }
        #endregion

        #region Draw

        /// <summary>
        /// Draw positions; the Vector2 fields default to the zero vector, while the list is created
        /// at type initialization so it can be added to at once.
        /// </summary>
        private static Vector2 _legendPosition;
        protected static List<Vector2> _arrowAssistSpritePosition = new List<Vector2>();
        protected static Vector2 _rtArrowAssistSpritePosition;
        protected static Vector2 _ltArrowAssistSpritePosition;
        protected static Vector2 _upArrowAssistSpritePosition;
        protected static Vector2 _dnArrowAssistSpritePosition;
        protected static ThresholdCounters _counters;

        // Level 1.1
        static bool _isWaitingOnMessage;
        /// <summary>
        /// Names for the message and user-input waits, which sit with _isWaitingOnMessage and
        /// _isWaitingOnUser; End clears both of those flags.
        /// </summary>
        static string COUNTER_NAME_MESSAGE_WAIT = "MESSAGE_WAIT";
        /// <summary>
        /// Per-word amount for the message wait: 150 for each word.
        /// </summary>
        static int _messageWaitPerWord = 150;
        static bool _isWaitingOnUser;
        static string COUNTER_NAME_USER_INPUT_WAIT = "USER_INPUT_WAIT";
        /// <summary>
        /// Starts at 0, and End leaves it unchanged.
        /// </summary>
        static int _assistStep;

        /// <summary>
        /// Draw_1_7
        /// </summary>
        /// <param name="gameTime"></param>
        /// <param name="spriteBatch"></param>
        protected static void Draw_1_7(GameTime gameTime, SpriteBatch spriteBatch)
        {
        }

        #endregion

        #region Update

        /// <summary>
        /// IsComplete
        /// </summary>
        public static bool IsComplete
        {
            // Starts false; End, or the end of the last step, sets it true.
            get { return _isComplete; }
        }

        /// <summary>
        /// Load
        /// </summary>
        /// <param name="xmlReader"></param>
        public static void Load(XmlReader xmlReader)
        {
        }

        /// <summary>
        /// Save
        /// </summary>
        /// <param name="writer"></param>
        public static void Save(XmlWriter writer)
        {
        }

        protected static bool _isComplete = false;

        /// <summary>
        /// CheckPointStateTriggerOptions
        /// </summary>
        public enum CheckPointStateTriggerOptions
        {
            /// <summary>
            /// NONE has value 0, so it is the default CompletionTrigger of a new AssistCheckPoint.
            /// </summary>
            NONE, 
            TIMED,
            USER_INPUT,
            EVENT
        }
        #endregion

        /// <summary>
        /// AssistCheckPoint
        /// </summary>
        public struct AssistCheckPoint
        {
            /// <summary>
            /// A plain struct, so assigning or storing one copies every field, including
            /// IsComplete; marking a copy complete leaves the original unchanged.
            /// </summary>
            public string LevelName;
            public string CheckPointName;
            public bool IsComplete;

            // What triggers completion of this checkpoint or allows it to move to the next checkpoint?
            public AssistManager.CheckPointStateTriggerOptions CompletionTrigger;
            /// <summary>
            /// Both trigger structs sit inside every checkpoint, whichever trigger
            /// CompletionTrigger names; as value types they start with null strings and a Duration
            /// of 0.
            /// </summary>
            public AssistManager.CheckPointEventTrigger CompletionEventTrigger;
            public AssistManager.CheckPointTimedTrigger CompletionTimedTrigger;

            // Set the next check point for the three possible outcomes
            public string SuccessCheckpointName;
            /// <summary>
            /// Names of the next checkpoint after failure and after timeout, alongside
            /// SuccessCheckpointName; because they are plain strings, the compiler does not catch a
            /// wrong name.
            /// </summary>
            public string FailedCheckpointName;
            public string TimeoutCheckpointName;

            // Checkpoint state values
            public AssistManager.AssistStateOptions UserInputAssistState;
            /// <summary>
            /// The per-area states a checkpoint carries, one for each of the five static area
            /// states above.
            /// </summary>
            public AssistManager.AssistStateOptions AudioAssistState;
            public AssistManager.AssistStateOptions CharacterAssistState;
            public AssistManager.AssistStateOptions TowerAssistState;
            public AssistManager.AssistStateOptions HUDAssistState;
        }

        /// <summary>
        /// CheckPointEventTrigger
        /// </summary>
        public struct CheckPointEventTrigger
        {
            /// <summary>
            /// The event, source and context strings that describe the event an EVENT trigger waits
            /// for.
            /// </summary>
            public string Event;
            public string EventSource;
            public string EventContext;
        }

        /// <seealso cref="MK.Managers.AssistManager"/>
        public struct CheckPointTimedTrigger
        {
            /// <summary>
            /// Time in milliseconds so values should be at least 1000
            /// </summary>
            public int Duration;
        }
    }
}
