using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Input;

using MK.Managers;

namespace MK.Views
{
    /// <summary>
    /// An enum describing the screen transition state.
    /// </summary>
    public enum ScreenState
    {
        /// <summary>
        /// Order follows a screen's life: fading in, fully shown, fading out, then hidden while
        /// covered by another screen.
        /// </summary>
        TransitionOn,
        Active,
        TransitionOff,
        Hidden,
        Loading,
        Ended
    }



    /// <summary>
    /// A screen is a single layer that has update and draw logic, and which
    /// can be combined with other layers to build up a complex menu system.
    /// For instance the main menu, the options menu, the "are you sure you
    /// want to quit" message box, and the main game itself are all implemented
    /// as screens.
    /// </summary>
    public abstract partial class GameScreen
    {
        //! blurb that displays when memory device is disconnected
        protected const string MESSAGE_STORAGE_RECONNECT = "Please check your storage device.";
        protected const string MESSAGE_STORAGE_PRESS = "Press  ";
        protected const string MESSAGE_STORAGE_WHEN_READY = "  when it is ready";
        //! flag to indicate whether it is waiting for storage to be valid
        protected bool _isWaitingOnStorage;
        //! flag to indicate whether it is waiting for storage (loaded from save game)
        protected bool _isLoadingStoragePath = false;
        //! flag to indicate whether it is waiting for load 
        protected bool _isWaitingForLoad;
        //! flag to indicate whether screen is waiting for user input
        protected bool _isWaitingForUser;
        //! flag to indicate whether pause screen is showing
        protected bool _isPauseShowing;
        //! most recent coins on hand
        protected float _lastCoins;
        //! position of message to reconnect storage
        protected Vector2 storageMessagePosition;
        //! width of message to reconnect storage
        protected int storageMessageWidth;
        /// <summary>
        /// Can stay unset until SetScreenId is called, because some screens only learn their id
        /// after construction.
        /// </summary>
        protected int _screenId;
        protected String _screenName;

        bool isPopup;
        
        TimeSpan transitionOnTime;
        //! How long it takes to transition off.
        TimeSpan transitionOffTime;

        /// <summary>
        /// Runs from 0 (fully on) to 1 (fully off). Update moves it toward 1 while leaving or
        /// covered and toward 0 while showing.
        /// </summary>
        float transitionPosition;

        protected ScreenState screenState;

        /// <summary>
        /// Once set, every later Update keeps the screen in TransitionOff until the fade ends and
        /// the screen is removed.
        /// </summary>
        bool isExiting;

        /// <summary>
        /// Refreshed on every Update call, so IsActive reflects the most recent frame only.
        /// </summary>
        bool otherScreenHasFocus;

        //! identifier of this screen
        public virtual int ScreenId
        {
            get { return _screenId; }
            protected set {_screenId = value; }
        }

        //! sometimes we dont know the screenid until later, so we have a setter to put it in later
        virtual public void SetScreenId(int id)
        {
            _screenId = id;
        }

        //! primarily for debugging..
        public virtual String ScreenName
        {
            get { return _screenName; }
            protected set { _screenName = value; }
        }

        //! return true if this screen can be resumed..when it is unpaused
        //!  by default we say false.. but subclasses may return true
        public virtual bool CanResume { get { return false; } }

        /// <summary>
        /// Normally when one screen is brought up over the top of another,
        /// the first screen will transition off to make room for the new
        /// one. This property indicates whether the screen is only a small
        /// popup, in which case screens underneath it do not need to bother
        /// transitioning off.
        /// </summary>
        public bool IsPopup
        {
            get { return isPopup; }
            protected set { isPopup = value; }
        }


        /// <summary>
        /// Gets or sets the duration of the screen transition on time.
        /// </summary>
        public TimeSpan TransitionOnTime
        {
            get { return transitionOnTime; }
            protected set { transitionOnTime = value; }
        }


        /// <summary>
        /// Gets or sets the duration of the screen transition off time.
        /// </summary>
        public TimeSpan TransitionOffTime
        {
            get { return transitionOffTime; }
            protected set { transitionOffTime = value; }
        }


        /// <summary>
        /// Gets the current position of the screen transition, ranging
        /// from zero (fully active, no transition) to one (transitioned
        /// fully off to nothing).
        /// </summary>
        public float TransitionPosition
        {
            get { return transitionPosition; }
            protected set { transitionPosition = value; }
        }

        /// <summary>
        /// Gets an indication of the transition alpha of the screen,
        /// derived from the current transition position.
        /// </summary>
        public byte TransitionAlpha
        {
            // Inverts the transition position into an opacity. Position 0 gives 255, 1 gives 0,
            // and 0.5 gives 127 because 127.5 is truncated by the byte cast.
            get { return (byte)(255f - TransitionPosition * 255f); }
        }


        /// <summary>
        /// Gets the current screen transition state.
        /// </summary>
        public ScreenState ScreenState
        {
            get { return screenState; }
            protected set { screenState = value; }
        }

        protected virtual void InitEvents()
        {
            return;
        }

		/// <summary>
        /// Redraws a possibly obscured game screen, typically grey'd out
        /// </summary>
        public virtual void ShowPauseScreen(GameTime gameTime)
        {
            return;
        }

        /// <summary>
        /// EventArg that happens when the pause screen is cancelled
        ///  because of this, we dont have to subscribe an event in ALL subclasses
        /// </summary>
        public virtual void PauseScreen_Exiting(object sender, EventArgs args)
        {
            // Returns straight to Active rather than fading in again, so subclasses need not
            // subscribe to the pause screen's event themselves.
            screenState = ScreenState.Active;
        }

        /// <summary>
        /// Gets whether or not the screen is exiting.
        /// Sub-screens can check the value of this property in
        /// their HandleInput method to change behaviour if we are on the way out.
        /// </summary>
        public bool IsExiting
        {
            get { return isExiting; }
        }


        /// <summary>
        /// Event for the screen exiting.
        /// </summary>
        public event EventHandler Exiting;

        /// <summary>
        /// Unloads content for the screen.
        /// </summary>
        public virtual void UnloadContent()
        {
        }

        /// <summary>
        /// Updates the presence information for this screen
        /// </summary>
        protected virtual void UpdatePresence()
        {
            return;
        }

        /// <summary>
        /// Indicates whether the game screen has the screen manager's focus.
        /// </summary>
        public bool IsActive
        {
            // A screen still fading in counts as active so it can take input during the fade. One
            // fading out or hidden never does, and neither does any screen while another has
            // focus.
            get { return !otherScreenHasFocus && 
                        ( screenState == ScreenState.TransitionOn || screenState == ScreenState.Active); }
        }

        /// <summary>
        /// Gets the screen manager that manages this screen.
        /// </summary>
        public ScreenManager ScreenManager
        {
            get { return screenManager; }
            internal set { screenManager = value; }
        }


        /// <summary>
        /// Sets a new state for this game screen.
        /// </summary>
        public virtual void Update(GameTime gameTime,
                                   bool otherScreenHasFocus,
                                   bool coveredByOtherScreen)
        {
            // Stored before the state logic so IsActive uses this frame's focus.
            this.otherScreenHasFocus = otherScreenHasFocus;

            // Exiting wins over being covered. A dying screen always fades off and never becomes
            // Hidden.
            if (isExiting)
            {
                // if the screen is going away to die,
                screenState = ScreenState.TransitionOff;

                //  does not transition off the screen, remove it now
                if (!UpdateTransition(gameTime, transitionOffTime, 1))
                    ScreenManager.RemoveScreen(this);
            }
            else if (coveredByOtherScreen)
            {
                // if another screen of consequence is being shown, make room in the layers for it.

                //! transition off..then hide
                if (UpdateTransition(gameTime, transitionOffTime, 1))
                    screenState = ScreenState.TransitionOff;
                else
					//! make room in layers for this screen
                    screenState = ScreenState.Hidden;
            }
            else
            {
                //! transition us in, complete the transition
                if (UpdateTransition(gameTime, transitionOnTime, -1))
                    screenState = ScreenState.TransitionOn;
                else
                    screenState = ScreenState.Active;
            }
        }


        /// <summary>
        /// Subclass our game screen so we know when we were passed the user's input
        /// </summary>
        public virtual void HandleInput(GameTime gameTime)
        {
            return;
        }


        /// <summary>
        /// Draws this game screen
        /// </summary>
        public virtual void Draw(GameTime gameTime)
        {
            return;
        }
    }
}
