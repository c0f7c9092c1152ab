using System.Xml;

namespace MK.Managers
{
    public class GameOptionsManager
    {
        public void Load(XmlReader xmlReader)
        {
        }

        public void Save(XmlWriter writer)
        {
        }
    }
}
