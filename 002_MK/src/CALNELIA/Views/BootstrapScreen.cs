using System.Threading;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;
using Microsoft.Xna.Framework.GamerServices;
using CALNELIA.Common;
using CALNELIA.Managers;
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

		private static string _Configuration_Name = "Content\\GameConfiguration";

		/// <summary>
		/// The screens given come up once the game's configuration and fonts are loaded.
		/// </summary>
		public BootstrapScreen(params GameScreen[] screensToLoad)
		{
			this.screensToLoad = screensToLoad;
			isNeeded = true;
		}

		/// <summary>
		/// Loads what every screen needs: the configuration and the fonts it names, the game state
		/// and the options kept from the last time.
		/// </summary>
		public override void LoadContent()
		{
			graphicsDevice = ScreenManager.GraphicsDevice;
			GameConfiguration configuration = ScreenManager.Game.Content.Load<GameConfiguration>(_Configuration_Name);
			FontManager.GetInstance().LoadContent(ScreenManager.Game.Content, configuration.FontNames);
			StorageManager.LoadGameState();
			GameOptionsManager.LoadOptions();
			if (GameOptionsManager.Options.IsFullScreen)
				((global::MK.MK)ScreenManager.Game).ResetFullScreen(true);
		}

		/// <summary>
		/// Hands over to the screens to load on the first update, and goes.
		/// </summary>
		public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
		{
			base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);

			if (!screensStarted)
			{
				screensStarted = true;
				foreach (GameScreen screen in screensToLoad)
				{
					ScreenManager.AddScreen(screen);
				}
				isNeeded = false;
				ExitScreen();
			}
		}
	}
} // End of namespace CALNELIA.Views
