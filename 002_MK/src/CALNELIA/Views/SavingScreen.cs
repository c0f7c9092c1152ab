using System.Threading;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using CALNELIA.Managers;
using CALNELIA.Common;

/// <summary>
/// In a Windows environment, making a save can be nearly instantaneous.  On the Xbox, however,
/// it can take a while, so we save using a thread so our graphics can still animate smoothly
/// in the foreground.  This screen is what shows while the save is going on (only if the
/// game pauses after a few moments)
/// </summary>
namespace CALNELIA.Views
{
    /// <summary>
    /// Saving screen; it reuses the loading-screen field layout, including a list of screens to
    /// load.
    /// </summary>
    class SavingScreen : GameScreen
    {
        private GraphicsDevice graphicsDevice;
        private bool loadingIsSlow;
        private bool otherScreensAreGone;

          private bool screensStarted;
          private GameScreen[] screensToLoad;

        private bool isNeeded;

        /// <summary>
        /// Draw position of the saving indicator.
        /// </summary>
        private Vector2 savingPosition;
        /// <summary>
        /// Wait handle used to signal the saving animation thread to stop.
        /// </summary>
        private EventWaitHandle savingAnimationThreadExit;

        private const string _SavingText = "Saving...";
        private System.Action saveOperation;

        /// <summary>
        /// A screen that runs the save given once it shows, then brings up the screens to load.
        /// </summary>
        public SavingScreen(bool loadingIsSlow, System.Action saveOperation, params GameScreen[] screensToLoad)
        {
            this.loadingIsSlow = loadingIsSlow;
            this.saveOperation = saveOperation;
            this.screensToLoad = screensToLoad;
            isNeeded = true;
        }

        public override void LoadContent()
        {
            graphicsDevice = ScreenManager.GraphicsDevice;
            savingPosition = new Vector2(ScreenManager.ScreenBaseDimensions.X / 2 - 60, ScreenManager.ScreenBaseDimensions.Y / 2);
        }

        /// <summary>
        /// Saves once the screen has been drawn, then hands over to the screens to load.
        /// </summary>
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);

            if (otherScreensAreGone && !screensStarted)
            {
                screensStarted = true;
                saveOperation();
                isNeeded = false;
                foreach (GameScreen screen in screensToLoad)
                {
                    ScreenManager.AddScreen(screen);
                }
                ExitScreen();
            }
        }

        public override void Draw(GameTime gameTime)
        {
            otherScreensAreGone = true;
            if (!loadingIsSlow)
                return;

            ScreenManager.StartSpriteBatch();
            ScreenManager.SpriteBatch.DrawString(FontManager.GetFont(FontManager.HeaderFontIndex), _SavingText, savingPosition, Color.White * (TransitionAlpha / 255f));
            ScreenManager.EndSpriteBatch();
        }
    }
} // End of namespace CALNELIA.Views
