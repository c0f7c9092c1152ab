/*
 * Fetches the content at an absolute address into a reusable in-memory buffer and exposes it as a
 * raw stream, decoded text or Base64, together with the response's length and type. Get streams
 * the response body in ByteLen-sized chunks and keeps a failed response's error message. It then
 * searches the decoded text for an HTML meta refresh tag. When that tag points elsewhere, Get
 * fetches the target recursively, so the buffer and URI end up holding the last page reached. Text
 * decoding detects the charset from the content type unless AppointEncoding is set, and falls back
 * to GB2312. ConvertURI resolves relative links against a base address.
 */
using System;
using System.Linq;
using System.Text;
using System.Net;
using System.IO;
using System.Text.RegularExpressions;

namespace CALNELIA {
    /// <summary>
    /// 下载文件
    /// ----------------
    /// 操作地址并的到结果数据
    /// 支持文件断点下载
    /// 支持页面刷新跳转
    /// 
    /// URL中必须要包含协议格式否则会报错
    /// </summary>
    public class Download:IDisposable {
        /// <summary>
        /// _Url keeps the text as given, while _URI is the parsed form that Get requests and that a
        /// meta refresh replaces, so after a refresh the two can differ.
        /// </summary>
        private string _Url;
        private Uri _URI;

        /// <summary>
        /// 下载的文件地址
        /// </summary>
        public string Url {
            get {
                return _Url;
            }
            set {
                _Url = value;
                if (_URI == null) _URI = new Uri(_Url);

                if (_URI.ToString() != _Url) _URI = new Uri(_Url);
            }
        }
        
        /// <summary>
        /// URL
        /// </summary>
        public Uri URI {
            get {
                return _URI;
            }
            // Setting URI directly leaves Url's text unchanged; Get requests only this value.
            set {
                _URI = value;
            }
        }

        /// <summary>
        /// Whole seconds, so at most 255. Get multiplies this by 1000 to get the request timeout in
        /// milliseconds.
        /// </summary>
        private byte _TimeoutSecond;

        /// <summary>
        /// 请求超时秒重
        /// </summary>
        public byte TimeoutSecond {
            get {
                return _TimeoutSecond;
            }
            set {
                _TimeoutSecond = value;
            }
        }

        /// <summary>
        /// Size of the read buffer that Get allocates for each request; _Init sets 10240 bytes.
        /// </summary>
        private int _ByteLen;

        /// <summary>
        /// 缓冲区大小
        /// </summary>
        public int ByteLen {
            get {
                return _ByteLen;
            }
            set {
                _ByteLen = value;
            }
        }

        /// <summary>
        /// Every Get call reuses this one stream: it is truncated, refilled and rewound. A
        /// reference taken from ResultStream therefore stays the same object across fetches but
        /// sees only the latest content.
        /// </summary>
        private MemoryStream _memoryStream;

        //已跟随的刷新跳转层数,互相跳转的页面最多跟随50层
        private int _Refreshes;

        /// <summary>
        /// 结果对象
        /// </summary>
        public MemoryStream ResultStream {
            get {
                return _memoryStream;
            }
        }

        private long _ContentLength;

        /// <summary>
        /// 返回内容长度
        /// </summary>
        public long ContentLength {
            get {
                return _ContentLength;
            }
        }

        private string _ContentType;

        /// <summary>
        /// 返回内容类型
        /// </summary>
        public string ContentType {
            get {
                return _ContentType;
            }
        }

        private string _DistanceMessage;

        /// <summary>
        /// 远程服务器返回页面中的返回消息
        /// 如果返回为空则请求成功
        /// </summary>
        public string DistanceMessage {
            get {
                return _DistanceMessage;
            }
        }

        /// <summary>
        /// 远程服务器返回页面的错误号
        /// </summary>
        public int DistanceErrorCode {
            get {
                if (_DistanceMessage == null) return 0;
				// Takes the first run of digits in the stored message, so '...error: (404) Not
				// Found.' gives 404. A message with no digits, or with a run too long for int so
				// that Parse throws, gives 0.
				string errorCode = Regex.Match(_DistanceMessage,@"\d+",RegexOptions.Multiline).Value;
				if(errorCode.Trim().Length>0){
					try{
						return int.Parse(errorCode);
					}catch{
						return 0;
					}
				}else return 0;
            }
        }

        /// <summary>
        /// 目标页面编码类型
        /// </summary>
        public enum DistanceEncode {
            /// <summary>
            /// 简体中文
            /// </summary>
            GB2312,
            /// <summary>
            /// Unicode的中文编码
            /// </summary>
            UTF_8
        }

        private DistanceEncode _Encode;

        /// <summary>
        /// 获取转换封装对象时的编码
        /// </summary>
        public DistanceEncode Encode {
            get {
                return _Encode;
            }
            set {
                _Encode = value;
            }
        }

        private bool _AppointEncoding;

        /// <summary>
        /// 指定想要获取得文本流的编码
        /// </summary>
        public bool AppointEncoding {
            get {
                return _AppointEncoding;
            }
            set {
                _AppointEncoding = value;
            }
        }

        /// <summary>
        /// Takes everything after 'charset=' in the content type recorded by Get, strips quotes,
        /// turns '-' into '_' and upper-cases it. So 'text/html; charset=utf-8' becomes 'UTF_8' and
        /// parses to that member. Any other name, or a missing charset, falls back to GB2312 in the
        /// catch.
        /// </summary>
        private void _TestEncoding() {
            string charset = Regex.Match(_ContentType, @"(?<=(charset\=)).*$", RegexOptions.IgnoreCase).Value;
            charset = charset.Replace("\"", "").Replace("'", "").Replace('-', '_').ToUpper();
            try {
                _Encode = (DistanceEncode)Enum.Parse(_Encode.GetType(), charset);
            } catch {
                _Encode = DistanceEncode.GB2312;
            }
        }

        /// <summary>
        /// 读取结果字符串
        /// </summary>
        public string ResultText {
            get {
                // An empty buffer returns before any charset detection, so this getter reads the
                // content type only when there is content.
                if (_memoryStream.Length == 0) return string.Empty;
                // Unless the caller pinned Encode through AppointEncoding, each read detects it
                // again from the content type and overwrites any value set earlier.
                if (!_AppointEncoding) _TestEncoding();
                // The member name becomes the encoding name by turning '_' back into '-', so UTF_8
                // is looked up as 'UTF-8'.
                return Encoding.GetEncoding(_Encode.ToString().Replace('_', '-')).GetString(_memoryStream.ToArray());
            }
        }

        /// <summary>
        /// Base64编码结果
        /// </summary>
        public string ResultBase64 {
            get {
                if (_memoryStream.Length == 0) return string.Empty;                
                return Convert.ToBase64String(_memoryStream.ToArray());
            }
        }

        /// <summary>
        /// URL相对地址转化为绝对地址的静态结构
        /// </summary>
        public struct ConvertURI {
            public string BaseUrl;

            public string RelativeUrl;

            public override string ToString() {
                if (RelativeUrl == null) return BaseUrl;
                if (RelativeUrl.Length == 0) return BaseUrl;

                if (RelativeUrl.ToLower().IndexOf(@"http://") != -1 || RelativeUrl.ToLower().IndexOf(@"https://") != -1) return RelativeUrl;

                if (RelativeUrl[0] == '/') {
                    Uri _u = new Uri(BaseUrl);
                    return _u.GetLeftPart(UriPartial.Authority) + RelativeUrl;
                } else {
                    // Keeps the base up to and including its last '/', dropping the file name. The
                    // link is appended as it is, so '../' segments are not collapsed.
                    return BaseUrl.Substring(0, BaseUrl.LastIndexOf('/') + 1) + RelativeUrl;
                }
            }

            /// <summary>
            /// Only a null or empty base is rejected; the relative part may be null or empty.
            /// </summary>
            public ConvertURI(string baseUrl, string relativeUrl) {
                if (baseUrl == null) throw new Exception("基准地址不能为空");
                if (baseUrl == string.Empty) throw new Exception("基准地址不能为空");
                
                BaseUrl = baseUrl;
                RelativeUrl = relativeUrl;
            }
        }

        /// <summary>
        /// 根据URI获得数据
        /// </summary>
        public void Get() {
            // Clears content left by any earlier fetch, including a page from an earlier refresh
            // step.
            _memoryStream.SetLength(0);
            WebRequest wr = WebRequest.Create(URI);
            wr.Credentials = CredentialCache.DefaultCredentials;
            wr.Timeout = _TimeoutSecond * 1000;
            WebResponse wrs;

            try {
                wrs = wr.GetResponse();
                _ContentLength = wrs.ContentLength;
                _ContentType = wrs.ContentType;

                using (Stream s = wrs.GetResponseStream()) {
                    byte[] buffer = new byte[_ByteLen];
                    int count;
                    // Read returns 0 only at end of stream, so the loop copies the whole body
                    // whatever ContentLength says. ContentLength is only recorded and can be -1
                    // when the server sends none.
                    while ((count = s.Read(buffer, 0, buffer.Length)) > 0) {
                        _memoryStream.Write(buffer, 0, count);
                    }
                    // Rewinds so that readers of ResultStream start at the first byte.
                    _memoryStream.Seek(0, SeekOrigin.Begin);

                    s.Close();
                    s.Dispose();
                }

                wrs.Close();
            } catch (Exception ex) {
                // A failure from GetResponse or the read, such as a timeout or an HTTP error
                // status, is kept as its message. The buffer then holds whatever was read before
                // the failure.
                _DistanceMessage = ex.Message;
            }

            wr.Abort();

            //是否具有刷新或者跳转的代码
            string reg = "<meta\\s+HTTP-EQUIV=\"REFRESH\"[^>].*?>";
            // For a non-empty buffer, ResultText also runs charset detection, so Encode reflects
            // this page before the tag is searched.
            Match m = Regex.Match(ResultText, reg, RegexOptions.IgnoreCase);
            if (m.Value != string.Empty) {
                //获得URL的值
                string jumpUrl = Regex.Match(m.Value, @"(?<=(URL=)).*?(?=(['"">\s]))", RegexOptions.IgnoreCase).Value;
                if (jumpUrl != string.Empty) {
                    //格式化反斜杠地址
                    jumpUrl = jumpUrl.Replace('\\', '/');
                    //生成绝对地址
                    jumpUrl = new ConvertURI(_URI.ToString(), jumpUrl).ToString();
                    // Following stops when the target equals the current address ignoring case,
                    // which ends a self-refreshing page, or once 50 nested refreshes are active.
                    // The counter is decremented after the recursive call returns, so it measures
                    // depth. The nested Get refills the same buffer, so the final content and URI
                    // are those of the last page reached.
                    if (jumpUrl.ToLower() != _URI.ToString().ToLower() && _Refreshes < 50) {
                        _URI = new Uri(jumpUrl);
                        _Refreshes++;
                        Get();
                        _Refreshes--;
                    }
                }
            }//判断刷新结束
        }//

        /// <summary>
        /// Closing the buffer leaves ResultStream, ResultText and ResultBase64 unusable afterwards;
        /// errors from closing are swallowed.
        /// </summary>
        public void Dispose() {
            try {
                _memoryStream.Close();
                _memoryStream.Dispose();
            } catch { }
        }

        /// <summary>
        /// Defaults shared by every constructor: a 10 KB read buffer, GB2312 as the fallback
        /// charset, and automatic charset detection.
        /// </summary>
        private void _Init(byte timeout) {
            _TimeoutSecond = timeout;
            _ByteLen = 1024 * 10;
            _memoryStream = new MemoryStream();
            _Encode = DistanceEncode.GB2312;
            _AppointEncoding = false;
        }

        /// <summary>
        /// Stores the given Uri as it is, without parsing again.
        /// </summary>
        public Download(Uri uri, byte timeout) {
            _URI = uri;
            _Url = uri.ToString();
            _Init(timeout);
        }

        /// <summary>
        /// The default timeout is 3 seconds.
        /// </summary>
        public Download(Uri uri) : this(uri,3) { }

        /// <summary>
        /// Goes through the Url setter, so the text must be an absolute address with a scheme or
        /// construction throws.
        /// </summary>
        public Download(string url,byte timeout) {
            Url = url;
            _Init(timeout);
        }

        public Download(string url) : this(url,3) { }
    }
}
