namespace RALLARIO.Common.Define.Content
{
	using System.Collections.Generic;
	
	/// <summary>
	/// World space that groups maps and can nest child spaces, forming a tree; both lists start
	/// empty rather than null.
	/// </summary>
	public class WorldSpace : WorldObject
	{
		/// <summary>
		/// The designation
		/// </summary>
		private string designation;

		/// <summary>
		/// The maps
		/// </summary>
		private List<Map> maps = new List<Map>();

		/// <summary>
		/// The spaces
		/// </summary>
		private List<WorldSpace> spaces = new List<WorldSpace>();

		/// <summary>
		/// Gets or sets the designation.
		/// </summary>
		/// <value>
		/// The designation.
		/// </value>
		public string Designation
		{
			get { return designation; }
			set { designation = value; }
		}

		/// <summary>
		/// Gets or sets the maps.
		/// </summary>
		/// <value>
		/// The maps.
		/// </value>
		public List<Map> Maps
		{
			get { return maps; }
			set { maps = value; }
		}

		/// <summary>
		/// Gets or sets the spaces.
		/// </summary>
		/// <value>
		/// The spaces.
		/// </value>
		public List<WorldSpace> Spaces
		{
			get { return spaces; }
			set { spaces = value; }
		}
	}
}
