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
    }
} // End of namespace CALNELIA.Views
