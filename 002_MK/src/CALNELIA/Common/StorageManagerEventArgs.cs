using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;

namespace CALNELIA.Common
{
	/// <summary>
	/// Event data carrying a value held in a field named for an XML document.
	/// </summary>
	public class StorageManagerEventArgs<T> : EventArgs
	{
		private T xmlDocument ;

		public StorageManagerEventArgs(T xmlDocument)
		{
			this.xmlDocument = xmlDocument;
		}

		/// <summary>
		/// What the storage operation read or wrote.
		/// </summary>
		public T XmlDocument
		{
			get { return xmlDocument; }
		}
	}
} // End of namespace CALNELIA.Common
