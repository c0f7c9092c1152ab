/*
 * A MiniGameScreen subclass that adds no behaviour; it only passes fixed arguments to the base
 * constructor.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;
using CALNELIA.Common;
using CALNELIA.Items;
using CALNELIA.Managers;
using CALNELIA.Storage;
using CALNELIA.Views;
using CALNELIA.World;

namespace CALNELIA.Views
{
	public class ReplayGameScreen : MiniGameScreen // a dummy class
	{
		/// <summary>
		/// Passes the name "Dummy" and null for the other two base arguments.
		/// </summary>
		public ReplayGameScreen ()
				: base("Dummy", null, null)
		{
		}
	}
} // End of namespace CALNELIA.Views
