using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content
{
	/// <summary>
	/// Base Class for all generic ThemeContent.
	/// This is a serializable class.
	/// </summary>
	public class ThemeContent : ContentObject
	{
		/// <summary>
		/// This Name is declared here on ThemeContent itself and is independent of any name held by
		/// ContentObject.
		/// </summary>
		protected string name;
		protected string displayName;
		/// <summary>
		/// Holds only the cue name; the sound itself is looked up elsewhere.
		/// </summary>
		protected string cueName;

		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		public string DisplayName
		{
			get { return displayName; }
			set { displayName = value; }
		}

		public string CueName
		{
			get { return cueName; }
			set { cueName = value; }
		}
	}
}
