#region Using Statements

using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Input.Touch;

using MK.Managers;
using System.Xml;

#endregion

namespace MK
{
    /// <summary>
    /// Some InputManager Prototype
    /// </summary>
    public static partial class InputManager
    {
        #region Fields

        /// <summary>
        /// A stick must pass half deflection (0.5 of 1.0) before it counts as pressed.
        /// </summary>
        private const float analogLimit = 0.50f;
        /// <summary>
        /// Default cap on typed text; StartTextInput() and EndTextInput() both return to it.
        /// </summary>
        private const int MAX_TEXT_INPUT_LENGTH = 15;
        /// <summary>
        /// Click timing thresholds, in milliseconds, checked in rising order: click 500, double
        /// click 1000, held 1750.
        /// </summary>
        private const int mouseClickThreshold = 500;
        private const int mouseDClickThreshold = 1000;
        private const int mouseHeldThreshold = 1750;
        /// <summary>
        /// Read once from the enum, so the entries follow the declaration order of Action.
        /// </summary>
        private static readonly string[] actionNames = Enum.GetNames(typeof(Action));

        private static bool _hasKeyInput = false;
        private static bool _hasMouseInput = false;
        private static bool _hasControllerInput = false;
        private static bool _hasGestureInput = false;

        private static KeyboardState currentKeyboardState;
        private static KeyboardState previousKeyboardState;

        /// <summary>
        /// Replaced by StartTextInput(int) and reset to the default by EndTextInput.
        /// </summary>
        private static int _maxTextInputLength = MAX_TEXT_INPUT_LENGTH;
        private static bool _isHandlingTextInput = false;
        private static string currentTextInput;

        private static GestureAction _currentGestureAction;
        private static bool _isTap;

        private static bool isControllerKnown = false;
        private static PlayerIndex declaredPlayerIndex = PlayerIndex.One;
        private static PlayerIndex currentPlayerIndex = PlayerIndex.One;
        private static int currentGamePad;

        private static MouseState mouseStateCurrent;
        private static MouseState mouseStatePrevious;

        private static bool isLMouseDown = false;
        private static bool isLMouseUp = false;

        private static Vector2 mouseAtLMouseClicked;
        private static bool wasLMouseClicked = false;
        private static bool wasLMouseDClicked = false;
        private static bool isWaitingOnLMouseClick = false;

        private static bool isLMouseHeld = false;
        private static bool isWaitingOnLMouseHeld = false;

        private static global::MK.Common.ThresholdCounters thresholdCounters;

        private static string COUNTER_NAME_LMOUSE_CLICK_PERSIST = "LMOUSCP";

        /// <summary>
        /// Zero means a click stays set until the model is next updated.
        /// </summary>
        private static int clickPersistDuration = 50; // milliseconds 

        #endregion

        #region Enumerations

        /// <summary>
        /// Commonplace input actions are given scalable mappings.
        /// </summary>
        public enum Action
        {
            // Menu
            MainMenu,
            Build,
            Ok,
            Back,

            // Game Control
            SelectCard,
            SpinCard,
            Delete,

            // Tanks
            NextTank,
            PreviousTank,

            // Items
            SelectItem,
            UseItem,
            DaBomb,

            // Cursor
            CursorLeft,
            CursorRight,
            CursorUp,
            CursorDown,
            PreviousTower,
            NextTower,
            PageLeft,
            PageRight,
            ToggleNarrative,
            SpeedUp,
            SpeedDown,
            ScrollForward,
            ScrollBackward,
            TankOne,
            TankTwo,
            TankThree,

            // Cheat
            Cheat,

            /// <summary>
            /// Count marker, not a real action; it sizes the action map array, so new actions go
            /// above it.
            /// </summary>
            TotalActionCount
        }

        public enum GamePadButtons
        {
            Start,
            Back,
            A,
            B,
            X,
            Y,
            Up,
            Down,
            Left,
            Right,
            DUp,
            DDown,
            DLeft,
            DRight,
            LeftShoulder,
            RightShoulder,
            LeftTrigger,
            RightTrigger
        }

        /// <summary>
        /// Coordinates one action to multiple input devices (for one player).
        /// </summary>
        public class ActionMap
        {
            public List<GamePadButtons> gamePadButtons;
            public List<Keys> keyboardKeys;
        }

        /// <summary>
        /// Drag and flick start at 10 and 20 so the directional values follow their base value.
        /// </summary>
        public enum GestureAction
        {
            NONE,
            TAP,
            DOUBLE_TAP,
            DRAG = 10,
            DRAG_LEFT,
            DRAG_RIGHT,
            DRAG_UP,
            DRAG_DOWN,
            FLICK = 20,
            FLICK_LEFT,
            FLICK_RIGHT,
            FLICK_UP,
            FLICK_DOWN
        }

        #endregion

        #region Device State Properties

        public static bool HasKeyInput { get { return _hasKeyInput; } }
        public static bool HasMouseInput { get { return _hasMouseInput; } }
        public static bool HasControllerInput { get { return _hasControllerInput; } }
        public static bool HasGestureInput { get { return _hasGestureInput; } }

        #region Accessible Device State Properties


        /// <summary>
        /// The last state of the keyboard.
        /// </summary>
        public static KeyboardState CurrentKeyboardState
        {
            get { return currentKeyboardState; }
        }

        public static void StartTextInput()
        {
            // Uses the default length cap of 15.
            StartTextInput(MAX_TEXT_INPUT_LENGTH);
        }

        public static void StartTextInput(int maxLength)
        {
            // Clears earlier text first, so a new session never carries over old input.
            ClearCurrentTextInput();
            _isHandlingTextInput = true;
            // No check is made on the length, so callers must pass a positive value.
            _maxTextInputLength = maxLength;
        }

        public static void EndTextInput()
        {
            _isHandlingTextInput = false;
            _maxTextInputLength = MAX_TEXT_INPUT_LENGTH;
        }

        /// <summary>
        /// The last text entered.
        /// </summary>
        public static string CurrentTextInput
        {
            get { return currentTextInput; }
        }
        public static void ClearCurrentTextInput()
        {
            currentTextInput = "";
        }

        public static GestureAction CurrentGestureAction
        {
            get { return _currentGestureAction; }
        }

        public static bool IsTap
        {
            get { return _isTap; }
        }

        /// <summary>
        /// True if one has pressed a key on one of the game pads.
        /// 
        /// Not used for Phone.  Extend to support XBox game pads.
        /// </summary>
        public static bool IsControllerKnown
        {
            get { return isControllerKnown; }
        }
        /// <summary>
        /// The PlayerIndex the input manager is currently set to check.
        /// </summary>
        public static PlayerIndex DeclaredPlayerIndex
        {
            get { return declaredPlayerIndex; }
        }
        /// <summary>
        /// Sets the PlayerIndex that the input manager will check for input.  
        /// </summary>
        /// <param name="playerIndex">Player to monitor.</param>
        public static void SetDeclaredPlayerIndex(PlayerIndex playerIndex)
        {
            declaredPlayerIndex = playerIndex;
        }
        /// <summary>
        /// The PlayerIndex used to find the gamepad.
        /// </summary>
        public static PlayerIndex CurrentPlayerIndex
        {
            get { return currentPlayerIndex; }
        }
        /// <summary>
        /// The current controller being used for input.
        /// </summary>
        public static int CurrentGamePad
        {
            get { return currentGamePad; }
        }
        /// <summary>
        /// List of current states of all connected game pads.
        /// </summary>
        public static List<GamePadState> CurrentGamePadStates
        {
            get { return currentGamePadStates; }
        }
        /// <summary>
        /// Current state of the current gamepad.
        /// </summary>
        public static GamePadState CurrentGamePadState
        {
            get { return currentGamePadState; }
        }

        public static Vector2 CurrentMousePosition
        {
            get { return currentMousePosition; }
        }

        public static Vector2 MouseAtLMouseClicked
        {
            get { return mouseAtLMouseClicked; }
        }

        public static bool WasLMouseClicked
        {
            get { return wasLMouseClicked; }
        }

        /// <summary>
        /// Consumes the click so that only one handler acts on it; the tap flag is cleared along
        /// with it.
        /// </summary>
        public static void TakeLMouseClicked()
        {
            wasLMouseClicked = false;
            _isTap = false;
        }

        public static bool WasLMouseDClicked
        {
            get { return wasLMouseDClicked; }
        }

        public static void TakeLMouseDClicked()
        {
            wasLMouseDClicked = false;
        }

        /// <summary>
        /// Are we waiting on the completion of a left mouse click.
        /// </summary>
        public static bool IsWaitingOnLMouseClick
        {
            get
            {
                return isWaitingOnLMouseClick;
            }
        }

        /// <summary>
        /// Reset the left mouse button click.
        /// </summary>
        public static void StopWaitOnLMouseClick()
        {
            isWaitingOnLMouseClick = false;
            // Clears the timer as well, so the next wait starts from zero.
            waitOnLMouseClickCounter = TimeSpan.Zero;
        }

        public static bool IsLMouseHeld
        {
            get
            {
                return isLMouseHeld;
            }
        }

        /// <summary>
        /// Are we waiting on the completion of a left mouse held.
        /// </summary>
        public static bool IsWaitingOnLMouseHeld
        {
            get
            {
                return isWaitingOnLMouseHeld;
            }
        }

        /// <summary>
        /// Reset the left mouse button held.
        /// </summary>
        public static void StopWaitOnLMouseHeld()
        {
            isWaitingOnLMouseHeld = false;
            waitOnLMouseHeldCounter = TimeSpan.Zero;
        }

        /// <summary>
        /// How long a click state exists before reset.
        /// 
        /// Zero (0) means that a click state persist as long as the model is not updated.
        /// </summary>
        public static int ClickPersistDuration
        {
            get { return clickPersistDuration; }
        }

        /// <summary>
        /// Sets the click duration.
        /// </summary>
        /// <param name="duration">A non negative number in milliseconds.</param>
        public static void SetClickPersistDuration(int duration)
        {
            // No range check is made here; callers must pass a non-negative number.
            clickPersistDuration = duration;
        }

        #endregion

        #endregion

        #region Action Properties

        static ActionMap[] actionMaps;

        #region Accessible Action Properties

        /// <summary>
        /// Mappings of Input Action to Device
        /// </summary>
        public static ActionMap[] ActionMaps
        {
            get { return actionMaps; }
        }

        /// <summary>
        /// Checks whether the given action is pressed on any of its mapped input devices.
        /// </summary>
        /// <param name="action">The action to check.</param>
        /// <returns></returns>
        public static bool IsActionPressed(Action action)
        {
            // Indexes by enum value, so actionMaps must hold an entry for every Action before this
            // is called.
            return IsActionMapPressed(actionMaps[(int)action]);
        }

        /// <summary>
        /// Checks whether the given action was triggered on any of its mapped input devices.
        /// </summary>
        /// <param name="action">The action to check.</param>
        /// <returns></returns>
        public static bool IsActionTriggered(Action action)
        {
            return IsActionMapTriggered(actionMaps[(int)action]);
        }

        #endregion

        #endregion

        #region Initialization


        /// <summary>
        /// Initializes the input manager.
        /// </summary>
        public static void Initialize()
        {
            // Action maps must be reset first, since the action queries index into them.
            ResetActionMaps();
            InitializeTouchStates();
            InitializeGamePadStates();

            // Counters are made last; any counter use before Initialize runs meets null.
            thresholdCounters = new global::MK.Common.ThresholdCounters();
        }

        #endregion

        #region Touch
        
        private static void InitializeTouchStates()
        {
        }
        #endregion

        #region Load and Save Methods


        /// <summary>
        /// Restores the the input manager to its state during the last save cycle.
        /// </summary>
        /// <param name="reader"></param>
        public static void Load(System.IO.BinaryReader reader)
        {
        }

        /// <summary>
        /// Saves the state of the input manager for followup play during a new session.
        /// </summary>
        /// <param name="writer"></param>
        public static void Save(System.IO.BinaryWriter writer)
        {
        }

        public static void Load(XmlReader xmlReader)
        {
        }

        public static void Save(XmlWriter writer)
        {
        }

        #endregion
    }
}
