using System.Xml;
using CALNELIA.Managers;
using CALNELIA.Storage;

namespace CALNELIA.Characters
{
	public class CharacterStatisticStatus
	{
		/// <summary>
		/// Not used by the members here.
		/// </summary>
		public const int queueThreshold = 60;

		bool isDirty = false;

		/// <summary>
		/// Clears the dirty flag; nothing here sets it, so HasChanges stays false.
		/// </summary>
		public void AcceptChange()
		{
			this.isDirty = false;
		}

		public bool HasChanges
		{
			get { return this.isDirty; }
		}

		#region Resume
		public void Resume()
		{
		}
		#endregion

		#region Read/Write
		public void Load(XmlReader xmlReader)
		{
		}
		#endregion
	}
}
