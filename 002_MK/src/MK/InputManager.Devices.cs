#region Using Statements

using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;

#endregion

namespace MK
{
    /// <summary>
    /// The devices: polling keyboard, mouse and game pads, the default action map, and the
    /// pressed/triggered checks behind the actions.
    /// </summary>
    public static partial class InputManager
    {
        #region Fields

        /// <summary>
        /// One state per PlayerIndex, this frame's and the last frame's.
        /// </summary>
        private static List<GamePadState> currentGamePadStates;
        private static List<GamePadState> previousGamePadStates;
        /// <summary>
        /// The states of the pad at currentPlayerIndex.
        /// </summary>
        private static GamePadState currentGamePadState;
        private static GamePadState previousGamePadState;

        /// <summary>
        /// The mouse position in the game's virtual coordinates (through the inverse of the
        /// sprite scale matrix).
        /// </summary>
        private static Vector2 currentMousePosition;

        /// <summary>
        /// Time since the press that began the click wait; a release within mouseClickThreshold is
        /// a click, a second click within mouseDClickThreshold a double click.
        /// </summary>
        private static TimeSpan waitOnLMouseClickCounter;
        /// <summary>
        /// Set by a click while the click wait goes on for the second click of a double click.
        /// </summary>
        private static bool isWaitingOnLMouseDClick = false;
        /// <summary>
        /// Time the left button has been down; past mouseHeldThreshold it is held.
        /// </summary>
        private static TimeSpan waitOnLMouseHeldCounter;

        #endregion

        #region Action Map

        /// <summary>
        /// The default map: each action to its pad buttons and to keys, so that every action can
        /// be given from the keyboard. Keys stand for the pad buttons: Enter/Space A, Escape/Back
        /// B, X X, Y Y, Q/PageUp LB, E/PageDown RB, Home/Comma LT, End/Period RT, M/F10 Start,
        /// N/Tab Back, arrows the D-pad and left stick.
        /// </summary>
        private static void ResetActionMaps()
        {
            actionMaps = new ActionMap[(int)Action.TotalActionCount];

            // Menu
            setActionMap(Action.MainMenu, new[] { GamePadButtons.Start }, Keys.M, Keys.F10);
            setActionMap(Action.Build, new[] { GamePadButtons.Y }, Keys.Y, Keys.R);
            setActionMap(Action.Ok, new[] { GamePadButtons.A }, Keys.Enter, Keys.Space);
            setActionMap(Action.Back, new[] { GamePadButtons.B }, Keys.Escape, Keys.Back);

            // Game Control
            setActionMap(Action.SelectCard, new[] { GamePadButtons.X }, Keys.X, Keys.Delete);
            setActionMap(Action.SpinCard, new[] { GamePadButtons.Y }, Keys.Y, Keys.S);
            setActionMap(Action.Delete, new[] { GamePadButtons.X }, Keys.X, Keys.Delete);

            // Tanks
            setActionMap(Action.NextTank, new[] { GamePadButtons.RightShoulder }, Keys.E, Keys.PageDown);
            setActionMap(Action.PreviousTank, new[] { GamePadButtons.LeftShoulder }, Keys.Q, Keys.PageUp);

            // Items
            setActionMap(Action.SelectItem, new[] { GamePadButtons.A }, Keys.Enter, Keys.Space);
            setActionMap(Action.UseItem, new[] { GamePadButtons.A }, Keys.Enter, Keys.Space);
            setActionMap(Action.DaBomb, new[] { GamePadButtons.X }, Keys.X, Keys.B);

            // Cursor
            setActionMap(Action.CursorLeft, new[] { GamePadButtons.DLeft, GamePadButtons.Left }, Keys.Left);
            setActionMap(Action.CursorRight, new[] { GamePadButtons.DRight, GamePadButtons.Right }, Keys.Right);
            setActionMap(Action.CursorUp, new[] { GamePadButtons.DUp, GamePadButtons.Up }, Keys.Up);
            setActionMap(Action.CursorDown, new[] { GamePadButtons.DDown, GamePadButtons.Down }, Keys.Down);
            setActionMap(Action.PreviousTower, new[] { GamePadButtons.LeftShoulder }, Keys.Q, Keys.PageUp);
            setActionMap(Action.NextTower, new[] { GamePadButtons.RightShoulder }, Keys.E, Keys.PageDown);
            setActionMap(Action.PageLeft, new[] { GamePadButtons.LeftShoulder }, Keys.Q, Keys.PageUp);
            setActionMap(Action.PageRight, new[] { GamePadButtons.RightShoulder }, Keys.E, Keys.PageDown);
            setActionMap(Action.ToggleNarrative, new[] { GamePadButtons.Back }, Keys.N, Keys.Tab);
            // The pad has no button left for these, nor for the tanks by number and the cheat.
            setActionMap(Action.SpeedUp, new GamePadButtons[0], Keys.OemPlus, Keys.Add);
            setActionMap(Action.SpeedDown, new GamePadButtons[0], Keys.OemMinus, Keys.Subtract);
            setActionMap(Action.ScrollForward, new[] { GamePadButtons.RightTrigger }, Keys.End, Keys.OemPeriod);
            setActionMap(Action.ScrollBackward, new[] { GamePadButtons.LeftTrigger }, Keys.Home, Keys.OemComma);
            setActionMap(Action.TankOne, new GamePadButtons[0], Keys.D1, Keys.NumPad1);
            setActionMap(Action.TankTwo, new GamePadButtons[0], Keys.D2, Keys.NumPad2);
            setActionMap(Action.TankThree, new GamePadButtons[0], Keys.D3, Keys.NumPad3);

            // Cheat
            setActionMap(Action.Cheat, new GamePadButtons[0], Keys.F12);
        }

        private static void setActionMap(Action action, GamePadButtons[] buttons, params Keys[] keys)
        {
            ActionMap actionMap = new ActionMap();
            actionMap.gamePadButtons = new List<GamePadButtons>(buttons);
            actionMap.keyboardKeys = new List<Keys>(keys);
            actionMaps[(int)action] = actionMap;
        }

        private static bool IsActionMapPressed(ActionMap map)
        {
            return IsActionMapPressed(map, currentKeyboardState, currentGamePadState);
        }

        private static bool IsActionMapTriggered(ActionMap map)
        {
            return IsActionMapTriggered(map, currentKeyboardState, previousKeyboardState,
                currentGamePadState, previousGamePadState);
        }

        /// <summary>
        /// Down in the given states. While text is typed, the keys that type it do not count.
        /// </summary>
        internal static bool IsActionMapPressed(ActionMap map, KeyboardState keyboard, GamePadState gamePad)
        {
            foreach (Keys key in map.keyboardKeys)
            {
                if (keyboard.IsKeyDown(key) && !isTextInputKey(key))
                    return true;
            }
            foreach (GamePadButtons button in map.gamePadButtons)
            {
                if (isButtonDown(gamePad, button))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Down in the current states and up in the previous ones.
        /// </summary>
        internal static bool IsActionMapTriggered(ActionMap map, KeyboardState keyboard, KeyboardState previousKeyboard,
            GamePadState gamePad, GamePadState previousGamePad)
        {
            foreach (Keys key in map.keyboardKeys)
            {
                if (keyboard.IsKeyDown(key) && previousKeyboard.IsKeyUp(key) && !isTextInputKey(key))
                    return true;
            }
            foreach (GamePadButtons button in map.gamePadButtons)
            {
                if (isButtonDown(gamePad, button) && !isButtonDown(previousGamePad, button))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The buttons, the left stick past analogLimit for Up/Down/Left/Right and the triggers
        /// past analogLimit.
        /// </summary>
        private static bool isButtonDown(GamePadState state, GamePadButtons button)
        {
            switch (button)
            {
                case GamePadButtons.Start: return state.Buttons.Start == ButtonState.Pressed;
                case GamePadButtons.Back: return state.Buttons.Back == ButtonState.Pressed;
                case GamePadButtons.A: return state.Buttons.A == ButtonState.Pressed;
                case GamePadButtons.B: return state.Buttons.B == ButtonState.Pressed;
                case GamePadButtons.X: return state.Buttons.X == ButtonState.Pressed;
                case GamePadButtons.Y: return state.Buttons.Y == ButtonState.Pressed;
                case GamePadButtons.Up: return state.ThumbSticks.Left.Y > analogLimit;
                case GamePadButtons.Down: return state.ThumbSticks.Left.Y < -analogLimit;
                case GamePadButtons.Left: return state.ThumbSticks.Left.X < -analogLimit;
                case GamePadButtons.Right: return state.ThumbSticks.Left.X > analogLimit;
                case GamePadButtons.DUp: return state.DPad.Up == ButtonState.Pressed;
                case GamePadButtons.DDown: return state.DPad.Down == ButtonState.Pressed;
                case GamePadButtons.DLeft: return state.DPad.Left == ButtonState.Pressed;
                case GamePadButtons.DRight: return state.DPad.Right == ButtonState.Pressed;
                case GamePadButtons.LeftShoulder: return state.Buttons.LeftShoulder == ButtonState.Pressed;
                case GamePadButtons.RightShoulder: return state.Buttons.RightShoulder == ButtonState.Pressed;
                case GamePadButtons.LeftTrigger: return state.Triggers.Left > analogLimit;
                case GamePadButtons.RightTrigger: return state.Triggers.Right > analogLimit;
                default: return false;
            }
        }

        private static bool isAnyButtonDown(GamePadState state)
        {
            foreach (GamePadButtons button in Enum.GetValues(typeof(GamePadButtons)))
            {
                if (isButtonDown(state, button))
                    return true;
            }
            return false;
        }

        #endregion

        #region Initialization

        /// <summary>
        /// One released state per PlayerIndex.
        /// </summary>
        private static void InitializeGamePadStates()
        {
            currentGamePadStates = new List<GamePadState>();
            previousGamePadStates = new List<GamePadState>();
            for (PlayerIndex index = PlayerIndex.One; index <= PlayerIndex.Four; index++)
            {
                currentGamePadStates.Add(GamePadState.Default);
                previousGamePadStates.Add(GamePadState.Default);
            }
            currentGamePadState = GamePadState.Default;
            previousGamePadState = GamePadState.Default;
        }

        #endregion

        #region Update

        /// <summary>
        /// Reads keyboard, mouse and game pads once a frame, before the screens handle input.
        /// </summary>
        /// <param name="gameTime">The frame's time; clicks are timed on it.</param>
        /// <param name="spriteScaleMatrix">The matrix the screens are drawn with; the mouse
        /// position is taken through its inverse.</param>
        public static void Update(GameTime gameTime, Matrix spriteScaleMatrix)
        {
            GamePadState[] gamePads = new GamePadState[currentGamePadStates.Count];
            for (int i = 0; i < gamePads.Length; i++)
            {
                gamePads[i] = GamePad.GetState((PlayerIndex)i);
            }
            Update(gameTime, spriteScaleMatrix, Keyboard.GetState(), Mouse.GetState(), gamePads);
        }

        /// <summary>
        /// Update on given device states (one game pad state per PlayerIndex).
        /// </summary>
        internal static void Update(GameTime gameTime, Matrix spriteScaleMatrix,
            KeyboardState keyboard, MouseState mouse, GamePadState[] gamePads)
        {
            // Keyboard
            previousKeyboardState = currentKeyboardState;
            currentKeyboardState = keyboard;
            _hasKeyInput = keyboard.GetPressedKeyCount() > 0;

            // Game pads: the first pad on which a button goes down becomes the current one.
            for (int i = 0; i < gamePads.Length; i++)
            {
                previousGamePadStates[i] = currentGamePadStates[i];
                currentGamePadStates[i] = gamePads[i];

                if (!isControllerKnown && gamePads[i].IsConnected && isAnyButtonDown(gamePads[i]))
                {
                    isControllerKnown = true;
                    currentPlayerIndex = (PlayerIndex)i;
                    currentGamePad = i;
                }
            }
            if (!isControllerKnown)
            {
                currentPlayerIndex = declaredPlayerIndex;
                currentGamePad = (int)declaredPlayerIndex;
            }
            currentGamePadState = currentGamePadStates[currentGamePad];
            previousGamePadState = previousGamePadStates[currentGamePad];
            _hasControllerInput = currentGamePadState.IsConnected && isAnyButtonDown(currentGamePadState);

            // Mouse
            mouseStatePrevious = mouseStateCurrent;
            mouseStateCurrent = mouse;
            currentMousePosition = Vector2.Transform(new Vector2(mouse.X, mouse.Y), Matrix.Invert(spriteScaleMatrix));
            _hasMouseInput = mouse.Position != mouseStatePrevious.Position
                || mouse.LeftButton == ButtonState.Pressed
                || mouse.RightButton == ButtonState.Pressed
                || mouse.ScrollWheelValue != mouseStatePrevious.ScrollWheelValue;
            updateLMouse(gameTime);

            if (_isHandlingTextInput)
            {
                updateTextInput();
            }
        }

        /// <summary>
        /// Left button: a release within mouseClickThreshold of the press is a click (and a tap),
        /// kept for clickPersistDuration; a second click within mouseDClickThreshold of the first
        /// press is a double click; down for mouseHeldThreshold is held.
        /// </summary>
        private static void updateLMouse(GameTime gameTime)
        {
            // An earlier click lapses when its persist time is over (at once when it is zero).
            thresholdCounters.Update(gameTime);
            if (!thresholdCounters.IsCounting(COUNTER_NAME_LMOUSE_CLICK_PERSIST))
            {
                wasLMouseClicked = false;
                wasLMouseDClicked = false;
                _isTap = false;
            }

            bool isDown = mouseStateCurrent.LeftButton == ButtonState.Pressed;
            bool wasDown = mouseStatePrevious.LeftButton == ButtonState.Pressed;

            if (isWaitingOnLMouseClick)
                waitOnLMouseClickCounter += gameTime.ElapsedGameTime;
            if (isWaitingOnLMouseHeld)
                waitOnLMouseHeldCounter += gameTime.ElapsedGameTime;

            if (isDown && !wasDown)
            {
                isLMouseDown = true;
                isLMouseUp = false;
                if (!isWaitingOnLMouseClick)
                {
                    isWaitingOnLMouseClick = true;
                    isWaitingOnLMouseDClick = false;
                    waitOnLMouseClickCounter = TimeSpan.Zero;
                }
                isWaitingOnLMouseHeld = true;
                waitOnLMouseHeldCounter = TimeSpan.Zero;
            }
            else if (!isDown && wasDown)
            {
                isLMouseDown = false;
                isLMouseUp = true;
                isLMouseHeld = false;
                StopWaitOnLMouseHeld();

                if (isWaitingOnLMouseClick)
                {
                    double waited = waitOnLMouseClickCounter.TotalMilliseconds;
                    if (isWaitingOnLMouseDClick)
                    {
                        if (waited <= mouseDClickThreshold)
                        {
                            setLMouseClicked(gameTime);
                            wasLMouseDClicked = true;
                        }
                        StopWaitOnLMouseClick();
                    }
                    else if (waited <= mouseClickThreshold)
                    {
                        setLMouseClicked(gameTime);
                        isWaitingOnLMouseDClick = true;
                    }
                    else
                    {
                        StopWaitOnLMouseClick();
                    }
                }
            }
            else if (isDown && isWaitingOnLMouseHeld && waitOnLMouseHeldCounter.TotalMilliseconds >= mouseHeldThreshold)
            {
                isLMouseHeld = true;
                isWaitingOnLMouseHeld = false;
            }

            // The wait for a (second) click ends when its time is up.
            if (isWaitingOnLMouseClick && !isDown &&
                waitOnLMouseClickCounter.TotalMilliseconds > (isWaitingOnLMouseDClick ? mouseDClickThreshold : mouseClickThreshold))
            {
                StopWaitOnLMouseClick();
            }
        }

        private static void setLMouseClicked(GameTime gameTime)
        {
            wasLMouseClicked = true;
            mouseAtLMouseClicked = currentMousePosition;
            _isTap = true;
            if (clickPersistDuration > 0)
            {
                thresholdCounters.Start(COUNTER_NAME_LMOUSE_CLICK_PERSIST, gameTime, clickPersistDuration);
            }
        }

        /// <summary>
        /// Keys going down this frame: letters (upper case with Shift or Caps Lock), digits and
        /// space are added up to _maxTextInputLength; Back removes the last character.
        /// </summary>
        private static void updateTextInput()
        {
            if (currentTextInput == null)
                currentTextInput = "";

            bool upper = currentKeyboardState.IsKeyDown(Keys.LeftShift)
                || currentKeyboardState.IsKeyDown(Keys.RightShift);
            if (currentKeyboardState.CapsLock)
                upper = !upper;

            foreach (Keys key in currentKeyboardState.GetPressedKeys())
            {
                if (!previousKeyboardState.IsKeyUp(key))
                    continue;

                if (key == Keys.Back)
                {
                    if (currentTextInput.Length > 0)
                        currentTextInput = currentTextInput.Substring(0, currentTextInput.Length - 1);
                    continue;
                }

                char c;
                if (key >= Keys.A && key <= Keys.Z)
                    c = (char)((upper ? 'A' : 'a') + (key - Keys.A));
                else if (key >= Keys.D0 && key <= Keys.D9)
                    c = (char)('0' + (key - Keys.D0));
                else if (key >= Keys.NumPad0 && key <= Keys.NumPad9)
                    c = (char)('0' + (key - Keys.NumPad0));
                else if (key == Keys.Space)
                    c = ' ';
                else
                    continue;

                if (currentTextInput.Length < _maxTextInputLength)
                    currentTextInput += c;
            }
        }

        /// <summary>
        /// The keys text input takes (letters, digits, space, Back); while text is typed they give
        /// no action.
        /// </summary>
        private static bool isTextInputKey(Keys key)
        {
            return _isHandlingTextInput &&
                ((key >= Keys.A && key <= Keys.Z) || (key >= Keys.D0 && key <= Keys.D9) ||
                 (key >= Keys.NumPad0 && key <= Keys.NumPad9) || key == Keys.Space || key == Keys.Back);
        }

        #endregion
    }
}
