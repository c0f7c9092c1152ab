/*
 * Sets up the splash mini game: Init names the screen, turns on the HUD's automatic reclaim, makes
 * a random source and hooks the exit handler through InitEvents.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using MK.Managers;

namespace MK.Views
{
    public partial class SplashGameScreen
    {
        protected const string MESSAGE_PRESS = "Press  ";
        protected const string MESSAGE_TO_CONTINUE = "  to Continue";


        protected Vector2 startMessagePosition;
        protected int startMessageWidth;

        protected override void Init()
        {
            _screenName = "GameplayScreen";

            HudManager.AutoReclaim = true;

            _random = new System.Random();

            InitEvents();


        }

        protected override void InitEvents()
        {
            Exiting += SplashScreen_Exiting;
        }


        private void CardHasFocus(GameTime gameTime)
        {

        }



        protected void StartEndGamePrompt(GameTime gameTime)
        {
            // Only raises the flag that the game is waiting for the player.
            _isWaitingForUser = true;

        }


        protected static void ShowPauseMenu(GameTime gameTime)
        {
            // The pause screen is shown by the session's gameplay screen, not by this one.
            SessionManager.GamePlayScreen.ShowPauseScreen(gameTime);
        }
    }
}
