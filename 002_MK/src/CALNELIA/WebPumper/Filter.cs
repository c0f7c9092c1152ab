/*
 * A serializable regex step that turns input text into a list of strings. In Match mode it
 * collects the first match or all matches, and in Replace mode it yields one string with the
 * matches replaced. Run fills the internal result list, and ToString concatenates that list.
 * PagePart and IndexPage chain filters by feeding each filter's ToString into the next Run.
 * Matching is always case-insensitive. Settings are XML attributes, and the result list is kept
 * until the next Run replaces it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Serialization;

namespace CALNELIA.WebPumper {
    /// <summary>
    /// 过滤器
    /// </summary>
    [Serializable()]
    public class Filter {
        /// <summary>
        /// 匹配结果返回类型
        /// </summary>
        public enum ResultTypes {
            /// <summary>
            /// 全部
            /// </summary>
            Multi,
            /// <summary>
            /// 第一个
            /// </summary>
            Single
        }

        /// <summary>
        /// 匹配方式
        /// </summary>
        public enum MatchTypes {
            /// <summary>
            /// 匹配
            /// </summary>
            Match,
            /// <summary>
            /// 替换
            /// </summary>
            Replace
        }

        private ResultTypes _ResultType;

        /// <summary>
        /// 获取匹配结果的模式
        /// </summary>
        [XmlAttribute()]
        public ResultTypes ResultType {
            get {
                return _ResultType;
            }
            set {
                _ResultType = value;
            }
        }

        private MatchTypes _MatchType;

        /// <summary>
        /// 匹配方式
        /// </summary>
        [XmlAttribute()]
        public MatchTypes MatchType {
            get {
                return _MatchType;
            }
            set {
                _MatchType = value;
            }
        }

        private string _Replacement;

        /// <summary>
        /// 替换的文本
        /// </summary>
        [XmlAttribute()]
        public string Replacement {
            get {
                return _Replacement;
            }
            set {
                _Replacement = value;
            }
        }

        /// <summary>
        /// Output of the last Run; created once in the constructor and cleared at the start of each
        /// run.
        /// </summary>
        private List<string> _Result;

        /// <summary>
        /// 过滤器集合
        /// </summary>
        public List<string> GetResult() {
            return _Result;
        }

        private string _RegexString;

        /// <summary>
        /// 正则表达式
        /// </summary>
        [XmlAttribute()]
        public string RegexString {
            get {
                return _RegexString;
            }
            set {
                _RegexString = value;
            }
        }

        /// <summary>
        /// -1, the constructor default, means replace every match. Any other value goes to
        /// Regex.Replace as the maximum count, together with ReplaceStart.
        /// </summary>
        private int _ReplaceCount;

        /// <summary>
        /// 替换次数
        /// </summary>
        [XmlAttribute()]
        public int ReplaceCount {
            get {
                return _ReplaceCount;
            }
            set {
                _ReplaceCount = value;
            }
        }

        /// <summary>
        /// Character position in the input where replacement scanning starts; used only when
        /// ReplaceCount is not -1.
        /// </summary>
        private int _ReplaceStart;

        /// <summary>
        /// 替换开始位置
        /// </summary>
        [XmlAttribute()]
        public int ReplaceStart {
            get {
                return _ReplaceStart;
            }
            set {
                _ReplaceStart = value;
            }
        }

        /// <summary>
        /// 匹配
        /// </summary>
        /// <param name="input">源文本</param>
        public void Run(string input) {
            _Result.Clear();
            // An empty pattern passes the input through unchanged as the single result.
            if (_RegexString == string.Empty) { _Result.Add(input); return; }
            // Any exception in the block, such as an invalid pattern, clears the results before it
            // is rethrown, so ToString then gives '' rather than the previous run's output.
            try {
                Regex re = new Regex(_RegexString, RegexOptions.IgnoreCase);

                switch (_MatchType) {
                    case MatchTypes.Replace:
                        string rText = string.Empty;
                        // For example, input 'a1b2c3' with pattern '\d', replacement '#', count 2
                        // and start 0 gives 'a#b#c3'.
                        if (_ReplaceCount == -1)
                            rText = re.Replace(input, _Replacement);
                        else
                            rText = re.Replace(input, _Replacement, _ReplaceCount, _ReplaceStart);
                        _Result.Add(rText);
                        break;
                    case MatchTypes.Match:
                        switch (_ResultType) {
                            // No match leaves the list empty, so ToString yields '' and the next
                            // chained filter receives an empty string.
                            case ResultTypes.Single:
                                var m1 = re.Match(input);
                                if (m1.Success) {
                                    _Result.Add(m1.Value);
                                }
                                break;
                            case ResultTypes.Multi:
                                // Every match in order: 'a1b2' with pattern '\d' yields '1' and
                                // '2', which ToString joins as '12' with no separator.
                                var m2 = re.Matches(input, 0);
                                foreach (Match m in m2) {
                                    _Result.Add(m.Value);
                                }
                                break;
                        }
                        break;
                } //end switch

            } catch { _Result.Clear(); throw; }
        }//end function

        /// <summary>
        /// 重写字符串方法
        /// </summary>
        public override string ToString() {
            if (_Result == null) return string.Empty;
            StringBuilder sb = new StringBuilder();
            foreach (string s in _Result) {
                sb.Append(s);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Empty pattern, Single and Match, so Run returns the input as it is.
        /// </summary>
        public Filter() : this(string.Empty) { }

        public Filter(string regExp)
            : this(regExp, ResultTypes.Single) {
        }

        public Filter(string regExp, ResultTypes rType)
            : this(regExp, rType, MatchTypes.Match) {
        }


        /// <summary>
        /// Choosing a match type without a result type defaults to Multi, whereas the pattern-only
        /// constructor defaults to Single.
        /// </summary>
        public Filter(string regExp, MatchTypes mType)
            : this(regExp, ResultTypes.Multi, mType) {
        }


        public Filter(string regExp, ResultTypes rType, MatchTypes mType)
            : this(regExp, rType, mType, string.Empty) { }


        /// <summary>
        /// Every constructor ends here: the replacement defaults to empty, ReplaceCount to -1 and
        /// ReplaceStart to 0.
        /// </summary>
        public Filter(string regExp, ResultTypes rType, MatchTypes mType, string replacement) {
            _RegexString = regExp;
            _ResultType = rType;
            _MatchType = mType;
            _Replacement = replacement;
            _Result = new List<string>();
            _ReplaceCount = -1;
            _ReplaceStart = 0;
        }
    }//end class Filter
}
