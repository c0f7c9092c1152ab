using System.Threading;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Storage;
using CALNELIA.Camera;
using CALNELIA.Common;
using CALNELIA.Effects;
using CALNELIA.Managers;
using CALNELIA.Menus.Dialogs;
using CALNELIA.World;

namespace CALNELIA.Views
{
	/// <summary>
	/// The bootstrap screen is the first screen to load when the game starts.
	/// </summary>
	class BootstrapScreen : GameScreen
	{
		#region Fields

		/// <summary>
		/// Same set of fields as LoadingScreen and SavingScreen: a slow-load flag, an
		/// other-screens-gone flag, screens to start and a wait handle for the animation thread.
		/// </summary>
		bool loadingIsSlow;
		bool otherScreensAreGone;
		bool screensStarted;
		GameScreen[] screensToLoad;

		bool isNeeded;

		private GraphicsDevice graphicsDevice;
		Vector2 loadingPosition;
		/// <summary>
		/// Wait handle used to signal the loading animation thread to exit.
		/// </summary>
		private EventWaitHandle loadingAnimationThreadExit;
		#endregion
	}
} // End of namespace CALNELIA.Views
