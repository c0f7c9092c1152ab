/*
 * Contract for an object carrying a settable name and a free-text comment.
 */
using System.Xml.Serialization;

namespace CALNELIA.WebPumper {
    public interface IWebSite {
        string Name {
            get;
            set;
        }

        string Comment {
            get;
            set;
        }
    }
}
