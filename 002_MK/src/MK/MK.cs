/*
 * Holds flags and screen values for the running game that other code reads, and keeps them current
 * on device resets, activation and unload. Trial mode is read from Guide when the config loads and
 * again on each activation; switching full screen runs the same reset handling as a device-reset
 * event.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;
using MK.Managers;
namespace MK
{
	public partial class MK : Game
	{
		public void SetErrorTrack(String trackInfo)
		{
			_errorTrack = trackInfo;
		}

		public Boolean HasSystemStabilized
		{
			get { return _hasSystemStabilized; }
		}

		/// <summary>
		/// 系统稳定
		/// </summary>
		public void SystemIsStable()
		{
			_hasSystemStabilized = true;
		}

		public Boolean HasGraphicsResolution
		{
			get { return _hasGraphicsResolution; }
		}

		public Matrix SpriteMatrix
		{
			get { return _spriteMatrix; }
		}

		public Single ScreenScale
		{
			get { return _screenScale; }
		}

		public void ResetFullScreen(Boolean isFullScreen)
		{
			SetFullScreen(isFullScreen);
			handleGraphicsDeviceReset();
		}

		public Int32 FreeChallengeCount
		{
			// Fixed at four; no stored setting changes it.
			get { return 4; }
		}

		public void CheckTrialMode()
		{
			_isTrialMode = Guide.IsTrialMode;
			// Only this path sets the checked flag; activation refreshes the trial value without
			// setting it.
			_hasCheckedTrialMode = true;
		}

		public void LoadConfig()
		{
			CheckTrialMode();
		}

		private void GraphicsDevice_DeviceReset(object sender, EventArgs e)
		{
			handleGraphicsDeviceReset();
		}

		protected override void UnloadContent()
		{
			_fontManager.Unload();
			ContentCacheManager.Unload();
			base.UnloadContent();
		}

		private void MK_OnActivated(object sender, EventArgs args)
		{
			_isTrialMode = Guide.IsTrialMode;
		}

		protected override void Dispose(Boolean disposing)
		{
			base.Dispose(disposing);
		}
	}
}
