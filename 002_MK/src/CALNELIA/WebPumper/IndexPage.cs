/*
 * Crawls a listing page and its paginated siblings into an array of link records. GetIndex
 * downloads Url and narrows the HTML through Filters in order, each filter's ToString feeding the
 * next. Every remaining anchor becomes an HrefItem with an absolute href, tag-free text, title,
 * fresh GUID and timestamp. GetSubPage fills SubIndex from a numbered URL pattern and from anchors
 * left after SubIndexFilters, and GetIndex appends each of those pages' items. Filters keep their
 * last results, so running the same Filter objects elsewhere overwrites them.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography;

namespace CALNELIA.WebPumper {
    public class IndexPage {
        //所有连接
        const string anchorReg = @"<a\s(.|\n)*?/a>";
        //HREF
        const string hrefReg = @"(?<=(href\=('|\"")?))[^'^""]*?(?=(('|"")*(\s+|\>)))";
        //标题
        const string titleReg = @"(?<=(title\=('|\"")?))[^'^""]*?(?=(('|"")*(\s+|\>)))";
        //文本
        const string textReg = @"(?<=(<a[^>].*?\>)).*?(?=(\<\/a))";
        //清除HTML
        const string htmlReg = @"<[^>]*?>";

        private string _Url;

        private string _Name;
        private List<Filter> _Filters;
        private List<Filter> _SubIndexFilters;
        private string _SubIndexFormat;
        /// <summary>
        /// Generation runs only when the format is non-empty, the start is at least 0 and the max
        /// count is above 0. The constructor leaves both numbers at 0, so it is off by default.
        /// </summary>
        private int _SubIndexStartNumber;
        private int _SubIndexMaxCount;
        /// <summary>
        /// Null until GetIndex runs, and replaced rather than extended by each GetIndex call.
        /// </summary>
        private HrefItem[] _Index;
        /// <summary>
        /// Extra listing URLs, distinct by exact string; GetSubPage rebuilds the list on each call.
        /// </summary>
        private List<string> _SubIndex;

        [XmlAttribute]
        public string Url {
            get {
                return _Url.ToString();
            }
            // An invalid or relative address is stored as empty, which makes _GetIndex return no
            // items and GetSubPage only clear SubIndex.
            set {
                try {
                    Uri uri = new Uri(value);
                    _Url = uri.ToString();
                } catch {
                    _Url = string.Empty;
                }
            }
        }

        [XmlAttribute]
        public string Name {
            get {
                return _Name.ToString();
            }
            set {
                _Name = value;
            }
        }

        /// <summary>
        /// 目录页获取并且使用的过滤器
        /// 用于生成路径集合
        /// </summary>
        public List<Filter> Filters {
            get {
                return _Filters;
            }
        }

        /// <summary>
        /// 目录页正则集合
        /// 用于生成获取的同目录的下级文件集合路径
        /// 通常用于分页目录URL不同时使用
        /// </summary>
        public List<Filter> SubIndexFilters {
            get {
                return _SubIndexFilters;
            }
        }

        /// <summary>
        /// 同目录下UrL的构成方式与某数值的CLR格式化方式
        /// </summary>
        public string SubIndexFormat {
            get {
                return _SubIndexFormat;
            }
            set {
                _SubIndexFormat = value;
            }
        }

        /// <summary>
        /// 格式化数字开始的值
        /// </summary>
        public int SubIndexStartNumber {
            get {
                return _SubIndexStartNumber;
            }
            set {
                _SubIndexStartNumber = value;
            }
        }

        /// <summary>
        /// 格式化数字最大值
        /// </summary>
        public int SubIndexMaxCount {
            get {
                return _SubIndexMaxCount;
            }
            set {
                _SubIndexMaxCount = value;
            }
        }

        /// <summary>
        /// 全部目录索引
        /// </summary>
        public HrefItem[] Index {
            get {
                return _Index;
            }
        }

        public List<string> SubIndex {
            get {
                return _SubIndex;
            }
        }


        private HrefItem[] _GetIndex(string url) {
            HrefItem[] gets;
            // An empty address yields an empty array without any request.
            if (url != string.Empty) {
                using (Download dl = new Download(url)) {
                    dl.Get();
                    // The address after any meta refresh, so relative links resolve against the
                    // page actually read.
                    string joinUrl = dl.URI.ToString();
                    // A failed or empty download gives an empty array.
                    if (dl.ResultText == string.Empty) return new HrefItem[] { };
                    string text = dl.ResultText;
                    dl.Dispose();
                    foreach (Filter f in _Filters) {
                        f.Run(text);
                        text = f.ToString();
                    }

                    MatchCollection found = Regex.Matches(text, anchorReg, RegexOptions.IgnoreCase);
                    int count = found.Count;
                    if (count > 0) {
                        gets = new HrefItem[count];
                        for (int i = 0; i < count; i++) {
                            string value = found[i].Value;
                            string _href = Regex.Match(value, hrefReg, RegexOptions.IgnoreCase).Value.Trim();
                            // HrefItem is a struct, and the array element is assigned in place. An
                            // anchor with no href resolves to the page address itself, because
                            // ConvertURI returns the base for an empty link.
                            gets[i].Href = new Download.ConvertURI(joinUrl, _href).ToString();

                            string _text = Regex.Match(value, textReg, RegexOptions.IgnoreCase).Value.Trim();
                            // Strips nested tags, so '<b>News</b>' becomes 'News'.
                            _text = Regex.Replace(_text, htmlReg, "", RegexOptions.Multiline);
                            gets[i].Text = _text;

                            gets[i].Title = Regex.Match(value, titleReg, RegexOptions.IgnoreCase).Value.Trim();

                            // Each call creates new GUIDs and times, so the same link fetched
                            // twice gets different identities.
                            gets[i].GUID = Guid.NewGuid().ToString();

                            gets[i].Time = DateTime.Now;
                        }
                    } else {
                        gets = new HrefItem[] { };
                    }
                }
            } else {
                gets = new HrefItem[] { };
            }
            return gets;
        }

        public void GetIndex() {
            // The main page's items come first. GetSubPage then refreshes SubIndex, and each sub
            // page's items are appended in SubIndex order. Links are not de-duplicated across
            // pages.
            _Index = _GetIndex(_Url);
            GetSubPage();
            if (_SubIndex.Count == 0) return;
            foreach (string url in _SubIndex) {
                HrefItem[] h = _GetIndex(url);
                if (h.Length > 0) {
                    // Array length is fixed, so each non-empty page builds a new array of the
                    // combined size.
                    HrefItem[] merged = new HrefItem[_Index.Length + h.Length];
                    Array.Copy(_Index, merged, _Index.Length);
                    Array.Copy(h, 0, merged, _Index.Length, h.Length);
                    _Index = merged;
                }
            }
        }

        /// <summary>
        /// Rebuilds SubIndex from the pattern and from SubIndexFilters; with an empty Url it only
        /// clears the list.
        /// </summary>
        public void GetSubPage() {
            if (_Url != string.Empty) {
                _SubIndex.Clear();
                Uri uRI = new Uri(_Url);
                string baseUrl = uRI.GetLeftPart(UriPartial.Authority);
                string currentUrl = uRI.ToString();

                //如果路径有分级特征则反汇
                if (uRI.AbsolutePath != "/") {
                    if (uRI.AbsolutePath.Split('.', '?', '#', '&', '=').Length > 1) {
                        currentUrl = currentUrl.Substring(0, currentUrl.LastIndexOf('/')) + "/";
                    } else {
                        if (currentUrl[currentUrl.Length - 1] != '/') {
                            currentUrl += "/";
                        }
                    }
                }//

                if ((_SubIndexFormat != string.Empty) && (_SubIndexStartNumber >= 0) && (_SubIndexMaxCount > 0)) {
                    //生成格式化集合
                    for (int i = 0; i < _SubIndexMaxCount; i++) {
                        try {
                            // A formatted result that is not a valid absolute URI throws and is
                            // skipped silently; duplicates are skipped too.
                            var _m = new { href = new Uri(string.Format(_SubIndexFormat, _SubIndexStartNumber + i)).ToString() };
                            var _s = _SubIndex.Find(url => { if (_m.href == url) return true; else return false; });
                            if (_s == null) _SubIndex.Add(_m.href);
                        } catch { }
                    }
                }//end if

                //设置有过滤器的话
                if (_SubIndexFilters.Count > 0) {
                    // Downloads Url again, separately from _GetIndex. An empty result returns
                    // early and keeps only the pattern-generated entries.
                    using (Download dl = new Download(_Url)) {
                        dl.Get();
                        if (dl.ResultText == string.Empty) return;
                        string text = dl.ResultText;
                        dl.Dispose();
                        foreach (Filter f in _SubIndexFilters) {
                            f.Run(text);
                            text = f.ToString();
                        }

                        MatchCollection found = Regex.Matches(text, anchorReg, RegexOptions.IgnoreCase);
                        int count = found.Count;

                        foreach (Match m in found) {
                            string href = Regex.Match(m.Value, hrefReg, RegexOptions.IgnoreCase).Value.Trim();

                            if (href.Length > 0) {
                                if (href.IndexOf(@"http://") < 0 && href.IndexOf(@"https://") < 0) {
                                    if (href[0] == '/') href = baseUrl + href;
                                    else href = currentUrl + href;
                                }

                                var _s = _SubIndex.Find(url => { if (href == url) return true; else return false; });
                                if (_s == null) _SubIndex.Add(href);
                            }//end if !empty
                        }//end foreach

                    }//end using dl
                }//end if index>0
            } else {
                _SubIndex.Clear();
            }
        }

        /// <summary>
        /// All strings start empty, so the Url and Name getters start with non-null values.
        /// </summary>
        public IndexPage() {
            _Filters = new List<Filter>();
            _SubIndexFilters = new List<Filter>();
            _SubIndex = new List<string>();
            _Url = _Name = _SubIndexFormat = string.Empty;
        }

        /// <summary>
        /// GUID and Time are written as XML attributes, while Text, Href and Title are written as
        /// elements.
        /// </summary>
        [Serializable()]
        public struct HrefItem {
            public string Text;

            public string Href;

            public string Title;

            [XmlAttribute()]
            public string GUID;

            [XmlAttribute()]
            public DateTime Time;

            public HrefItem(string text, string href, string title, string guid, DateTime now) {
                Text = text;
                Href = href;
                Title = title;
                GUID = guid;
                Time = now;
            }
        }//
    }//end class
}//
