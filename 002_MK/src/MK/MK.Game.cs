using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
namespace MK
{
	/// <summary>
	/// The game: its window, its components and the first screen.
	/// </summary>
	public partial class MK : Game
	{
		/// <summary>
		/// The virtual resolution every screen is laid out in; the sprite matrix scales it to the
		/// window.
		/// </summary>
		private static readonly Vector2 _baseDimensions = new Vector2(1280, 720);

		private GraphicsDeviceManager _graphics;
		private ScreenManager _screenManager;
		private AudioManager _audioManager;
		private FontManager _fontManager;

		private string _errorTrack;
		private bool _hasSystemStabilized;
		private bool _hasGraphicsResolution;
		private bool _hasCheckedTrialMode;
		private bool _isTrialMode;
		private Matrix _spriteMatrix = Matrix.Identity;
		private float _screenScale = 1f;

		public MK()
		{
			_graphics = new GraphicsDeviceManager(this);
			_graphics.PreferredBackBufferWidth = (int)_baseDimensions.X;
			_graphics.PreferredBackBufferHeight = (int)_baseDimensions.Y;
			Content.RootDirectory = "";
			IsMouseVisible = true;
			Window.Title = "MK";

			_fontManager = FontManager.GetInstance();

			_screenManager = new ScreenManager(this);
			Components.Add(_screenManager);
			_audioManager = new AudioManager(this);
			Components.Add(_audioManager);

			Activated += MK_OnActivated;
		}

		public ScreenManager ScreenManager
		{
			get { return _screenManager; }
		}

		protected override void Initialize()
		{
			InputManager.Initialize();
			LoadConfig();
			SessionManager.Start(_screenManager);

			base.Initialize();

			GraphicsDevice.DeviceReset += GraphicsDevice_DeviceReset;
			handleGraphicsDeviceReset();
		}

		protected override void LoadContent()
		{
			base.LoadContent();
			_screenManager.AddScreen(new BootstrapScreen(new MainMenuScreen()));
		}

		private void SetFullScreen(bool isFullScreen)
		{
			_graphics.IsFullScreen = isFullScreen;
			_graphics.ApplyChanges();
		}

		/// <summary>
		/// Works out the scale from the virtual resolution to the back buffer and hands it to the
		/// screen manager.
		/// </summary>
		private void handleGraphicsDeviceReset()
		{
			Viewport viewport = GraphicsDevice.Viewport;
			_screenScale = Math.Min(viewport.Width / _baseDimensions.X, viewport.Height / _baseDimensions.Y);
			_spriteMatrix = Matrix.CreateScale(_screenScale, _screenScale, 1f);

			_screenManager.SetScreenBaseDimensions(_baseDimensions);
			_screenManager.SetScale(_spriteMatrix, _screenScale);
			_hasGraphicsResolution = true;
		}

		protected override void Update(GameTime gameTime)
		{
			base.Update(gameTime);
		}

		protected override void Draw(GameTime gameTime)
		{
			GraphicsDevice.Clear(Color.Black);
			base.Draw(gameTime);
		}
	}
}
