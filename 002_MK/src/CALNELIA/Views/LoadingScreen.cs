using System;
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

		private const string _LoadingText = "Loading...";

		/// <summary>
		/// The loading screen is made through Load.
		/// </summary>
		private LoadingScreen(bool loadingIsSlow, GameScreen[] screensToLoad)
		{
			this.loadingIsSlow = loadingIsSlow;
			this.screensToLoad = screensToLoad;
			isNeeded = true;
			TransitionOnTime = TimeSpan.FromSeconds(0.5);
		}

		/// <summary>
		/// Every screen goes, and the loading screen comes up to bring the screens to load once
		/// they are gone. When loading is slow, it shows that it is loading meanwhile.
		/// </summary>
		public static void Load(ScreenManager screenManager, bool loadingIsSlow, params GameScreen[] screensToLoad)
		{
			foreach (GameScreen screen in screenManager.GetScreens())
			{
				screen.ExitScreen();
			}
			screenManager.AddScreen(new LoadingScreen(loadingIsSlow, screensToLoad));
		}

		public override void LoadContent()
		{
			graphicsDevice = ScreenManager.GraphicsDevice;
			loadingPosition = ScreenManager.ScreenBaseDimensions / 2;
		}

		/// <summary>
		/// Once the other screens are gone (and the loading text has been drawn), the screens to
		/// load are added, which loads them, and the loading screen goes.
		/// </summary>
		public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
		{
			base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);

			if (otherScreensAreGone && !screensStarted)
			{
				screensStarted = true;
				ScreenManager.RemoveScreen(this);
				foreach (GameScreen screen in screensToLoad)
				{
					ScreenManager.AddScreen(screen);
				}
				isNeeded = false;
				// The time spent loading is not the game's.
				ScreenManager.Game.ResetElapsedTime();
			}
		}

		public override void Draw(GameTime gameTime)
		{
			// The other screens are gone once this one stands alone on the stack.
			if (ScreenState == ScreenState.Active && ScreenManager.GetScreens().Length == 1)
			{
				otherScreensAreGone = true;
			}

			if (loadingIsSlow)
			{
				SpriteFont font = FontManager.GetFont(FontManager.HeaderFontIndex);
				Vector2 size = font.MeasureString(_LoadingText);
				ScreenManager.StartSpriteBatch();
				ScreenManager.SpriteBatch.DrawString(font, _LoadingText, loadingPosition - size / 2, FontManager.TitleColor * (TransitionAlpha / 255f));
				ScreenManager.EndSpriteBatch();
			}
		}
    }
} // End of namespace CALNELIA.Views
