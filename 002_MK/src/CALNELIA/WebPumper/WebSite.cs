/*
 * A plain serializable record of a site's name and comment, both written as XML attributes. It has
 * no behaviour of its own and carries the same two properties that IWebSite declares.
 */
using System;
using System.Xml.Serialization;

namespace CALNELIA.WebPumper {
    /// <summary>
    /// 站点结构
    /// </summary>
    [Serializable()]
    public class WebSite {
        private string _Name;

        /// <summary>
        /// 站点名称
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

        private string _Comment;

        /// <summary>
        /// 站点注释
        /// </summary>
        [XmlAttribute()]
        public string Comment {
            get {
                return _Comment;
            }
            set {
                _Comment = value;
            }
        }
    }//end class WebSite
}
