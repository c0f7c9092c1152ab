/*
 * Holds one page's raw content and a list of named PageParts. GetValue and the string indexer find
 * the first part whose Name equals the given name (case-sensitive) and return its result for the
 * content. Empty content, no parts or an unknown name give an empty string. Time starts at
 * DateTime.MinValue and changes only when a caller sets it.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography;

namespace CALNELIA.WebPumper {
    /// <summary>
    /// 网页结构
    /// </summary>
    [Serializable()]
    public class WebPage {
        private DateTime _Time;

        /// <summary>
        /// 获取时间
        /// </summary>
        [XmlAttribute]
        public DateTime Time {
            get {
                return _Time;
            }
            set {
                _Time = value;
            }
        }

        private string _Name;

        /// <summary>
        /// 站点名称
        /// </summary>
        [XmlAttribute]
        public string Name {
            get {
                return _Name;
            }
            set {
                _Name = value;
            }
        }

        private string _Content;

        /// <summary>
        /// 分析,访问
        /// </summary>
        public void SetContent(string content) {
            _Content = content;
        }

        private List<PagePart> _PageParts;

        public List<PagePart> PageParts {
            get {
                return _PageParts;
            }
        }

        public string GetValue(string name) {
            // Null content passes this check and reaches PagePart.GetResult, which returns empty
            // for null.
            if (_Content == string.Empty) return string.Empty;
            if (_PageParts.Count == 0) return string.Empty;
            // When names repeat, only the first matching part is used.
            var _i = _PageParts.Find(_pp => { if(_pp.Name == name) return true;else return false; });
            if (_i!=null)
                return _i.GetResult(_Content);
            else
                return string.Empty;
        }

        public string this[string name] {
            get {
                return GetValue(name);
            }
        }

        public WebPage() : this(string.Empty) { }

        public WebPage(string content) {
            _PageParts = new List<PagePart>();
            SetContent(content);
            _Time = DateTime.MinValue;
        }
    }//end class WebPage
}
