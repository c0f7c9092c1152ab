/*
 * Contract for a named extraction step that runs input text through its ordered filters to produce
 * a result and can save itself as XML or binary; PagePart implements it.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace CALNELIA.WebPumper {
    /// <summary>
    /// 接口部件
    /// </summary>
    public interface IPagePart {
        string Name {
            get;
            set;
        }

        bool Segment {
            get;
            set;
        }

        /// <summary>
        /// 过滤器
        /// </summary>
        List<Filter> Filters {
            get;
        }

        string GetResult(string input);

        void SaveXml(string xmlfile);

        void Save(string binaryfile);
    }
}
