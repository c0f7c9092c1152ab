#region using statements
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using RALLARIO.Common.Define.Content;
using System;
using CALNELIA.Common;
using CALNELIA.Managers;
using CALNELIA.Items;
using CALNELIA.Characters;

#endregion

namespace CALNELIA.Views
{
    /// <summary>
    /// Screen that hosts a mini game.
    /// </summary>
    public partial class MiniGameScreen : GameScreen, ObjectiveDeterministic
    {
        #region Fields

        protected ThresholdCounters _counters;

        /// <summary>
        /// Name of the movement wait counter in the construction counter.
        /// </summary>
        protected static string COUNTER_NAME_MOVE_WAIT = "MOVE_WAIT";
        /// <summary>
        /// These names are the counter keys, so they must match the names registered in _counters.
        /// </summary>
        protected static string COUNTER_NAME_ATTACK_WAIT = "ATTACK_WAIT";
        protected int movePositionThreshold;
        protected int _attackWaitThreshold;
        #endregion

        #region Properties

        /// <summary>
        /// Accessor for the victory and defeat messages.
        /// </summary>
        public virtual string CAPTION_LEVEL_SURVIVED
        {
            get { return "You Win!"; }
        }
        public virtual string CAPTION_LEVEL_LOSE
        {
            get { return "Try again?!"; }
        }

        public Rectangle MapArea
        {
            get { return mapArea; }
        }

        #endregion

        #region Initializations
        /// <summary>
        /// Initializes the screen name and its event handlers.
        /// </summary>
        protected override void Init()
        {
            // Uses the same screen name as the gameplay screen.
            _screenName = "GameplayScreen";
            InitEvents();
        }

        /// <summary>
        /// Initializes the update and input event handlers.
        /// </summary>
        protected override void InitEvents()
        {
            // Each call adds another handler, so running InitEvents twice would end the session
            // twice on exit.
            Exiting += new System.EventHandler(MiniGameScreen_Exiting);
        }

        void MiniGameScreen_Exiting(object sender, EventArgs e)
        {
            SessionManager.EndSession();
        }
        #endregion
        #region Update and Draw

        /// <summary>
        /// Handles the back button
        /// </summary>
        /// <param name="args">The arguments for the handler.</param>
        protected virtual void HandleBackButton(EventArgs args)
        {
            ShowPauseScreen(SessionManager.CurrentTime);
        }

        /// <summary>
        /// Allows the screen the chance to let the game item and other objects run
        /// their own logic.
        /// </summary>
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {

            // && binds tighter than ||. The session updates whenever it is not loaded, even when
            // covered; once loaded, it updates only while this screen is active and uncovered.
            if (!SessionManager.IsLoaded || IsActive && !coveredByOtherScreen)
            {
                // update the sessions clock.
                SessionManager.Update(gameTime);

                // _counters may be null, so the counters are updated only when they exist.
                if (_counters != null)
                {
                    _counters.Update(gameTime);
                }  


            }

        }

        /// <summary>
        /// Lets the game respond to player input. Unlike the Update method,
        /// this will only be called when the gameplay screen is active.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {        
            if (InputManager.IsActionTriggered(InputManager.Action.MainMenu))
            {
                // The main menu is pushed without this screen exiting. The return skips the HUD
                // input for this frame.
                ScreenManager.AddScreen(new MainMenuScreen());
                return;
            }
           
            HudManager.HandleInput(gameTime);
        }

       

        #region Draw

        /// <summary>
        /// Draws the gameplay screen.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SessionManager.Draw(gameTime);
        }
        #endregion

        #endregion
    }
}
