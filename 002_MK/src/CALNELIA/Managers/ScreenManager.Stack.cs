using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Managers
{
	/// <summary>
	/// The screen stack of the screen manager: adding and removing screens, and the update and
	/// draw passes over them.
	/// </summary>
	public partial class ScreenManager
	{
		#region Fields
		List<GameScreen> screens = new List<GameScreen>();
		List<GameScreen> screensToUpdate = new List<GameScreen>();

		private string _loadingMessage = "";
		private bool _applyScale = true;
		private Vector2 _screenBaseDimensions = new Vector2(1280, 720);
		private Matrix _spriteScaleMatrix = Matrix.Identity;
		private float _screenScale = 1f;
		private float _scaleFactor = 1f;
		private SpriteBatch _spriteBatch;
		private bool _isBatchActive;
		private bool isInitialized;
		private bool traceEnabled;
		#endregion

		/// <summary>
		/// Constructs a new screen manager component.
		/// </summary>
		public ScreenManager(Game game)
			: base(game)
		{
		}

		/// <summary>
		/// Looks up a screen on the stack by its name; null when none has it.
		/// </summary>
		public GameScreen this[string screenName]
		{
			get { return screens.Find(screen => screen.ScreenName == screenName); }
		}

		/// <summary>
		/// A copy of the screens on the stack, bottom first.
		/// </summary>
		public GameScreen[] GetScreens()
		{
			return screens.ToArray();
		}

		protected override void LoadContent()
		{
			_spriteBatch = new SpriteBatch(GraphicsDevice);

			foreach (GameScreen screen in screens)
			{
				screen.LoadContent();
			}
		}

		protected override void UnloadContent()
		{
			foreach (GameScreen screen in screens)
			{
				screen.UnloadContent();
			}
		}

		/// <summary>
		/// Reads the input, then updates each screen from the top down: only the topmost active
		/// screen handles input, and the screens under a screen that is no popup are told they
		/// are covered.
		/// </summary>
		public override void Update(GameTime gameTime)
		{
			InputManager.Update(gameTime, _spriteScaleMatrix);

			screensToUpdate.Clear();
			screensToUpdate.AddRange(screens);

			bool otherScreenHasFocus = !Game.IsActive;
			bool coveredByOtherScreen = false;

			while (screensToUpdate.Count > 0)
			{
				GameScreen screen = screensToUpdate[screensToUpdate.Count - 1];
				screensToUpdate.RemoveAt(screensToUpdate.Count - 1);

				screen.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);

				if (screen.ScreenState == ScreenState.TransitionOn ||
					screen.ScreenState == ScreenState.Active)
				{
					if (!otherScreenHasFocus)
					{
						screen.HandleInput(gameTime);
						otherScreenHasFocus = true;
					}

					if (!screen.IsPopup)
						coveredByOtherScreen = true;
				}
			}
		}

		public override void Draw(GameTime gameTime)
		{
			foreach (GameScreen screen in screens.ToArray())
			{
				if (screen.ScreenState == ScreenState.Hidden)
					continue;

				screen.Draw(gameTime);
			}
		}

		/// <summary>
		/// Adds a screen to the top of the stack; its content loads at once when the manager is
		/// already initialized.
		/// </summary>
		public void AddScreen(GameScreen screen)
		{
			screen.ScreenManager = this;

			if (isInitialized)
			{
				screen.LoadContent();
			}

			screens.Add(screen);
		}

		/// <summary>
		/// Removes a screen from the stack. Normally called by GameScreen.ExitScreen once the
		/// screen has transitioned off.
		/// </summary>
		public void RemoveScreen(GameScreen screen)
		{
			if (isInitialized)
			{
				screen.UnloadContent();
			}

			screens.Remove(screen);
			screensToUpdate.Remove(screen);
		}

		/// <summary>
		/// Begins the SpriteBatch, through the scale matrix when applyScale is set.
		/// </summary>
		public void StartSpriteBatch(bool applyScale)
		{
			if (applyScale)
				_spriteBatch.Begin(SpriteSortMode.Deferred, BlendState.AlphaBlend, null, null, null, null, _spriteScaleMatrix);
			else
				_spriteBatch.Begin();

			_isBatchActive = true;
		}
	}
} // End of namespace CALNELIA.Managers
