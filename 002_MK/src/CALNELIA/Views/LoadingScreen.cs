using System.Threading;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using CALNELIA.Common;
using CALNELIA.Managers;
using CALNELIA.World;

namespace CALNELIA.Views
{
    /// <summary>
    /// The loading screen comes up when the game loads the first lesson, or when the player
    /// quits a lesson and returns to the World Map.
    /// 
    /// During the loading screen the game loads all the screens for the game 
    /// world, many of which we keep open the entire time.
    /// </summary>
    class LoadingScreen : GameScreen
	{
		#region Fields
		
		/// <summary>
		/// Wait handle used to signal the animation thread to exit.
		/// </summary>
		EventWaitHandle loadingAnimationThreadExit;
		GraphicsDevice graphicsDevice;
                Vector2 loadingPosition;
        /// <summary>
        /// Flag meaning loading is slow, so the loading display is worth showing.
        /// </summary>
        bool loadingIsSlow;
        /// <summary>
        /// Set once the other screens have been removed.
        /// </summary>
        bool otherScreensAreGone;
        bool screensStarted;
        /// <summary>
        /// Screens this loading screen brings up once it takes over.
        /// </summary>
        GameScreen[] screensToLoad;
        /// <summary>
        /// Flag for whether this screen still needs to show.
        /// </summary>
        bool isNeeded;
        
        #endregion
    }
} // End of namespace CALNELIA.Views
