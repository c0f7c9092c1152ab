/*
 * A named, serializable extraction step. GetResult passes text through its Filters in order, each
 * filter's concatenated output becoming the next filter's input. SaveXml and Save write the whole
 * part, filters included, through Serialize. WebPage looks parts up by Name and calls GetResult.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace CALNELIA.WebPumper {
    /// <summary>
    /// 网页部件
    /// </summary>
    [Serializable()]
    public class PagePart:IPagePart {
        private string _Name;

        /// <summary>
        /// 部件名称
        /// </summary>
        [XmlAttribute()]
        public string Name {
            get {
                return _Name;
            }
            set {
                _Name = value;
            }
        }

        private bool _Segment;

        /// <summary>
        /// 是否包含在拆分部分中
        /// </summary>
        [XmlAttribute()]
        public bool Segment {
            get {
                return _Segment;
            }
            set {
                _Segment = value;
            }
        }
        private List<Filter> _Filters;

        /// <summary>
        /// 过滤器
        /// </summary>
        public List<Filter> Filters {
            get {
                return _Filters;
            }
        }

        /// <summary>
        /// 获取值
        /// </summary>
        public string GetResult(string input) {
            // Null input gives an empty string, and with no filters the input comes back
            // unchanged.
            if (input == null) return string.Empty;
            string ret = input;
            foreach(Filter f in Filters) {
                // Each Run overwrites that filter's stored results, so a Filter shared between
                // parts holds only the output of its last run.
                f.Run(ret);
                ret = f.ToString();
            }
            return ret;
        }

        /// <summary>
        /// 将对象按照XML方式保存
        /// </summary>
        /// <param name="xmlfile">保存的XML文件</param>
        public void SaveXml(string xmlfile) {
            Serialize.XmlSave(xmlfile, this);
        }

        /// <summary>
        /// 将对象按照二进制方式保存
        /// </summary>
        /// <param name="binaryfile">保存的二进制文件</param>
        public void Save(string binaryfile) {
            Serialize.BinarySave(binaryfile, this);
        }

        public PagePart() {
            _Filters = new List<Filter>();
        }
    }//end class PagePart
}
