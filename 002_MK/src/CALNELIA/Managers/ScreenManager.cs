using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Input;
using System.Xml;
using System.Xml.Serialization;
using CALNELIA.Common;
using CALNELIA.Storage;
using CALNELIA.Views;
using CALNELIA.World;

namespace CALNELIA.Managers
{
	/// <summary>
	/// The screen manager is a component which manages one or more GameScreen
	/// instances. It maintains a stack of screens, calls their Update and Draw methods
	/// at the appropriate times, and automatically routes input to the topmost active screen.
	/// </summary>
	public partial class ScreenManager : DrawableGameComponent, IScreenManager
	{
		#region Properties
		/// <summary>
		/// Read-only here; change the message through SetLoadingMessage.
		/// </summary>
		public string LoadingMessage
		{
			get { return _loadingMessage; }
		}
		public void SetLoadingMessage(string message)
		{
			_loadingMessage = message;
		}

		/// <summary>
		/// Read-only here; the parameterless StartSpriteBatch passes this flag on to decide whether
		/// scaling is applied.
		/// </summary>
		public bool ApplyScale
		{
			get { return _applyScale; }
		}
		public Vector2 ScreenBaseDimensions
		{
			get { return _screenBaseDimensions; }
		}
		// manual specification of virtual resolution
		public void SetScreenBaseDimensions(Vector2 baseDim)
		{
			_screenBaseDimensions = baseDim;
		}
		public Matrix SpriteScaleMatrix
		{
			get { return _spriteScaleMatrix; }
		}
		public float ScreenScale
		{
			get { return _screenScale; }
		}
		public float ScaleFactor
		{
			get { return _scaleFactor; }
		}
		/// <summary>
		/// Sets the matrix and the screen scale together so the two stay consistent; ScaleFactor is
		/// separate and is not changed here.
		/// </summary>
		public void SetScale(Matrix matrix, float scale)
		{
			_spriteScaleMatrix = matrix;
			_screenScale = scale;
		}

		public SpriteBatch SpriteBatch
		{
			get { return _spriteBatch; }
		}

		/// <summary>
		/// Whether a SpriteBatch is currently active.
		/// </summary>
		public bool IsBatchActive
		{
			// Tracks Begin and End calls made through the manager, so it is only accurate when
			// callers use StartSpriteBatch and EndSpriteBatch rather than calling SpriteBatch
			// directly.
			get { return _isBatchActive; }
		}

		/// <summary>
		/// Starts a SpriteBatch process via the ScreenManager, applying scaling
		/// according to _applyScale.
		/// </summary>
		public void StartSpriteBatch()
		{
			// Delegates to the overload that takes a scale flag, using the manager's current
			// setting.
			StartSpriteBatch(_applyScale);
		}


		/// <summary>
		/// A wrapper for the SpriteBatch End method and sets the _isBatchActive flag to false;
		/// </summary>
		public void EndSpriteBatch()
		{
			// End throws if no Begin is pending, so this must pair with a StartSpriteBatch call.
			_spriteBatch.End();
			// Cleared only after End returns, so if End throws the flag stays set.
			_isBatchActive = false;
		}

		/// <summary>
		/// Enable/Disable states for tracing statements
		/// </summary>
		public bool TraceEnabled
		{
			get { return traceEnabled; }
			set { traceEnabled = value; }
		}
		#endregion

		#region Initialization
		/// <summary>
		/// Initializes screenManager
		/// </summary>
		public override void Initialize()
		{
			// The base runs first and isInitialized is set only after it returns, so an exception
			// in the base leaves the flag false.
			base.Initialize();
			isInitialized = true;
		}
		#endregion

		#region Storage: Save and Load
		/// <summary>
		/// All four storage methods are empty, so the screen manager writes and reads no data.
		/// </summary>
		public static void Load(BinaryReader reader)
		{
		}

		public static void Save(BinaryWriter writer)
		{
		}

		public static void Load(XmlReader xmlReader)
		{
		}

		public static void Save(XmlWriter writer)
		{
		}
		#endregion
	}
} // End of namespace CALNELIA.Managers
