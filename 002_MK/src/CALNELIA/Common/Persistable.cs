using System.Xml;

namespace CALNELIA.Common
{
	/// <summary>
	/// Objects that keep their state in a saved session: Save and Load write and read it, Resume
	/// rebuilds what is not saved (graphics, sounds) after a Load.
	/// </summary>
	public interface Persistable
	{
		void Resume();
		void Save(XmlWriter xmlWriter);
		void Load(XmlReader xmlReader);
	}
} // End of namespace CALNELIA.Common
