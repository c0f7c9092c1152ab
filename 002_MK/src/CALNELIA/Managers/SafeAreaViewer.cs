using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using CALNELIA.Common;

namespace CALNELIA.Managers
{
	/// <summary>
	/// SafeAreaViewer class. Displays the player's viewing area.
	/// </summary>
	public class SafeAreaViewer
	{
		/// <summary>
		/// Offsets and colours for drawing the screen's title-safe and action-safe borders.
		/// </summary>
		private GraphicsDevice graphicsDevice;
		private int width;
		private int height;
		private int dx;
		private int dy;
		private Color notActionSafeColor;
		private Color notTitleSafeColor;
	}
} // End of namespace CALNELIA.Managers
