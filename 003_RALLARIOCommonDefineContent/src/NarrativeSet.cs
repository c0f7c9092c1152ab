namespace RALLARIO.Common.Define.Content
{
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Named grouping of narratives, held by name rather than by reference; names must be resolved
	/// elsewhere.
	/// </summary>
	public class NarrativeSet : ContentObject
	{
		/// <summary>
		/// The name
		/// </summary>
		protected string name;

		/// <summary>
		/// The description
		/// </summary>
		protected string description;

		/// <summary>
		/// The narratives names
		/// </summary>
		protected List<string> narrativesNames = new List<string>();

		/// <summary>
		/// Gets or sets the name.
		/// </summary>
		/// <value>
		/// The name.
		/// </value>
		[ContentSerializer(Optional = true)]
		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		/// <summary>
		/// Gets or sets the description.
		/// </summary>
		/// <value>
		/// The description.
		/// </value>
		[ContentSerializer(Optional = true)]
		public string Description
		{
			get { return description; }
			set { description = value; }
		}

		/// <summary>
		/// Gets or sets the narratives for the narrative set.
		/// </summary>
		/// <value>
		/// The narratives.
		/// </value>
		[XmlArray("NarrativeNames")]
		[XmlArrayItem("Item", typeof(string))]
		public List<string> NarrativeNames
		{
			get { return this.narrativesNames; }
			set { this.narrativesNames = value; }
		}

	}
}
