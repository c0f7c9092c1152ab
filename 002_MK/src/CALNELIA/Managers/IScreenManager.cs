using CALNELIA.Views;
using Microsoft.Xna.Framework;

namespace CALNELIA.Managers
{
	/// <summary>
	/// Provides public access to a ScreenManager instance.
	/// </summary>
	public interface IScreenManager
	{
		/// <summary>
		/// Looks up a screen by its name.
		/// </summary>
		GameScreen this[string screenName] { get; }
	}
} // End of namespace CALNELIA.Managers
