/*
 * Declares ItemAttributeState and a collection type, ItemAttributeStates. Each has Resume and XML
 * Save and Load methods whose bodies are empty, so neither keeps nor writes any data.
 */
using System.Xml;
using CALNELIA.Items;
using CALNELIA.Common;

namespace CALNELIA.Storage
{
	public class ItemAttributeState
	{
		public ItemAttributeState() { }



		#region Read/Write
		public void Resume()
		{
		}

		public void Save(XmlWriter xmlWriter)
		{
			
		}

		public void Load(XmlReader xmlReader)
		{
			
		}
		#endregion
	}

	public class ItemAttributeStates
	{
		#region Read/Write
		public void Resume()
		{
			
		}

		public void Save(XmlWriter xmlWriter)
		{
			
		}

		public void Load(XmlReader xmlReader)
		{
			
		}
		#endregion
	}
}
