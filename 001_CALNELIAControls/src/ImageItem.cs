/*
 * Holds the settings of one slide in an image slideshow and turns them into HTML. The URL, link,
 * caption and size properties are plain stored values. The two internal anchor properties build
 * ASP.NET HTML controls from those values whenever they are read. ViewImage gives a linked image
 * with a styled caption bar laid over it, or bare text when no view URL is set. ThumbImage gives a
 * linked thumbnail, or the shortened caption, that takes on the control's own inline style; Render
 * writes a thumbnail link of its own only when ThumbWidth is positive.
 */
using System.ComponentModel;
using System.Drawing ;
using System.Web ;
using System.Web.UI;
using System.Web.UI.WebControls ;
using System.Web.UI.HtmlControls ;
namespace CALNELIA.Controls
{
	/// <summary>
    /// ImageItem 存放幻灯图片基本属性i的类
	/// </summary>
	[ToolboxData("<{0}:ImageItem runat=server></{0}:ImageItem>")]
	[DesignTimeVisible(false)]

	public class ImageItem:WebControl
    {

        //默认的原图URL地址
         string _OriginalImageUrl=string.Empty;
        //默认的裁切过缩图URL地址
         string _ThumbImageUrl=string.Empty;
         //默认的缩图URL地址
         string _ViewImageUrl=string.Empty;

        //默认文本链接URL地址
         string _HRef=string.Empty;
        //默认的文本
         string _Text=string.Empty;

        
        //默认边框宽度
         Unit _ThumbWidth=new Unit();
        //默认边框高度
         Unit _ThumbHeight=new Unit() ;
        //默认文本限制
         int _TextLimit;
        //默认反射位置
        int _Offset ;
        //默认缩图长宽
        Unit _ViewHeight=new Unit() ;
        /// <summary>
        /// ViewWidth sets the caption bar width in ViewImage, at 5 pixels less than its numeric
        /// value.
        /// </summary>
        Unit _ViewWidth =new Unit() ;
        //默认标题位置调整
        int _TextBarOffset ; 
        //默认标题高度
        Unit _TextBarHeight ; 
        //默认背景颜色
		[Category("CALNELIA.Control.ImageSlide.ImageItem")]
        Color _TextBarBackColor = Color.FromArgb(51, 51, 51) ; 

        /// <summary>
        /// 原图url
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public string OriginalImageUrl{
            get{return _OriginalImageUrl;}
            set{_OriginalImageUrl=value;}
        }

        /// <summary>
        /// 裁切过的幻灯片图片 URL 
        /// </summary>

        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public string ThumbImageUrl{
            get{return _ThumbImageUrl;}
            set{_ThumbImageUrl=value;}
        }
        /// <summary>
        /// 原始缩图URL
        /// </summary>

        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public string ViewImageUrl{
            get{return _ViewImageUrl;}
            set{_ViewImageUrl=value;}
        }

        /// <summary>
        /// 幻灯片图片跳转URL
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public string HRef{
            get{return _HRef;}
            set{_HRef=value;}
        }

        /// <summary>
        /// 幻灯片图片文本
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public string Text{
            get{return _Text;}
            set{_Text=value;}
        }

        /// <summary>
        /// 幻灯片图片文本限制
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public int TextLimit{
            get{return _TextLimit;}
            set{_TextLimit=value;}
        }

        /// <summary>
        /// 限制文本
        /// </summary>
        public string LimitText
        {
            // Cuts the text to TextLimit characters and appends an ellipsis; e.g. Text "Sunset"
            // with TextLimit 3 gives "Sun…", while text of at most TextLimit characters comes back
            // unchanged. With the default TextLimit of 0, any non-empty text becomes just "…".
            get{
                if (_Text.Length>_TextLimit) 
                    return _Text.Substring(0, _TextLimit) + "…";
                return _Text;
            }
        }

        /// <summary>
        /// 幻灯片图片反射距离
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public int Offset{
            get{return _Offset;}
            set{_Offset=value;}
        }


        /// <summary>
        /// 幻灯背景宽度/0表示不输出
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
            public Unit ThumbWidth
        {
            get{return _ThumbWidth;}
            set{_ThumbWidth=value;}
        }

        /// <summary>
        /// 幻灯背景高度
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
            public Unit ThumbHeight
        {
            get{return _ThumbHeight;}
            set{_ThumbHeight=value;}
        }

        /// <summary>
        /// 幻灯图片高
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public Unit ViewHeight{
            get{return _ViewHeight;}
            set{_ViewHeight=value;}
        }
        /// <summary>
        /// 幻灯图片宽 在PREVIEW模式下，此属性只用于控制标题栏的宽度。
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public Unit ViewWidth{
            get{return _ViewWidth;}
            set{_ViewWidth=value;}
        }

        /// <summary>
        /// Passes this item to ThumbMaker.DealImageItem and does nothing else itself.
        /// </summary>
        internal void Deal(){
            ThumbMaker.DealImageItem(this);
        }

        /// <summary>
        /// 标题栏位置微调
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public int TextBarOffset
        {
            get{return _TextBarOffset;}
            set{_TextBarOffset=value;}
        }
        
        /// <summary>
        /// 标题栏位高度
        /// </summary>
        [Category("CALNELIA.Control.ImageSlide.ImageItem")]
        public Unit TextBarHeight
        {
            get{return _TextBarHeight;}
            set{_TextBarHeight=value;}
        }

        public Color TextBarBackColor{
            get{return _TextBarBackColor;}
            set{_TextBarBackColor=value;}
        }
        
        //定义内部地址变量
        HtmlAnchor _ViewImage = null; 
        HtmlAnchor _ThumbImage = null; 

        /// <summary>
        /// The anchor is created once and cached. When ViewImageUrl is set, each read adds another
        /// image and caption div to its children and sets its link and styles again.
        /// </summary>
        internal HtmlAnchor ViewImage{
            get{
                if (_ViewImage==null) 
                    _ViewImage=new HtmlAnchor();

                // With a view URL, the anchor wraps the image followed by a caption div. Without
                // one, it holds only the full, uncut Text, and no href or target is set on it.
                if (_ViewImageUrl!=string.Empty) {
                    HtmlImage img=new HtmlImage() ;
                    img.Src=_ViewImageUrl;
                    img.Style[HtmlTextWriterStyle.BorderWidth]="0px";

                    HtmlGenericControl _div=new HtmlGenericControl("div") ; 
                    _div.InnerText=LimitText;
                    _div.Style[HtmlTextWriterStyle.Height]=_TextBarHeight.ToString();
                    // Only the numeric part of the Unit is used, cut to an integer; e.g. a
                    // ViewWidth of 200px gives "195px", and the default empty Unit gives "-5px".
                    _div.Style[HtmlTextWriterStyle.Width]=
                        string.Format("{0}px",(int)(_ViewWidth.Value-5));
                    _div.Style[HtmlTextWriterStyle.Position]="relative";
                    // A negative top margin pulls the relatively positioned bar up over the bottom
                    // of the image; a TextBarOffset of 30 gives "-30px".
                    _div.Style[HtmlTextWriterStyle.MarginTop]=
                        string.Format("-{0}px",_TextBarOffset) ; 
                    
                    // ToHtml turns the default 51,51,51 gray into "#333333".
                    _div.Style[HtmlTextWriterStyle.BackgroundColor]=
                        System.Drawing.ColorTranslator.ToHtml(_TextBarBackColor) ; 
                    
                    _div.Attributes.Add("class","ImageSlite_TitleBar");

                    _ViewImage.Controls.Add(img);
                    _ViewImage.Controls.Add(_div);
                    _ViewImage.HRef=HRef;
                    _ViewImage.Target="_blank";
                    _ViewImage.Style[HtmlTextWriterStyle.BorderWidth]="0px";
                    _ViewImage.Style[HtmlTextWriterStyle.Display]="block";
                    _ViewImage.Style[HtmlTextWriterStyle.Overflow] = "hidden" ;
                }
                else{
                    _ViewImage.InnerText=_Text;
                }
                // The title always carries the full Text, even when the caption shows the
                // shortened LimitText.
                _ViewImage.Attributes["title"]=Text;
                return _ViewImage;}
        }
        
        /// <summary>
        /// Like ViewImage, this is a cached anchor, and each read with ThumbImageUrl set adds
        /// another image to it.
        /// </summary>
        internal HtmlAnchor ThumbImage{
            get{
                if (_ThumbImage==null) 
                    _ThumbImage=new HtmlAnchor();
                
                if (_ThumbImageUrl!=string.Empty) {
                    HtmlImage img=new HtmlImage() ;
                    img.Src=_ThumbImageUrl;
                    img.Style[HtmlTextWriterStyle.BorderWidth]="0px";
                    _ThumbImage.Controls.Add(img);
                }
                else{
                    // Without a thumbnail URL, the link shows the shortened caption, whereas
                    // ViewImage shows the full text in that case.
                    _ThumbImage.InnerText=LimitText;
                }

                // Assigning Style.Value replaces the whole inline style, so display:block is set
                // after the copy, or the copy would drop it.
                _ThumbImage.Style.Value=Style.Value;
                _ThumbImage.Style[HtmlTextWriterStyle.Display]="block";
                _ThumbImage.HRef=HRef;
                _ThumbImage.Target="_blank";
                _ThumbImage.Attributes["title"]=Text;
                return _ThumbImage;}
        }

        /// <summary>
        /// 重载标准的 HTML 呈现
        /// </summary>
        /// <param name="writer"></param>
        protected override void Render(HtmlTextWriter writer)
        {
            // Because the value is cast to int, a ThumbWidth below 1, such as the default empty
            // Unit or 0.5, renders nothing at all.
            if ((int)ThumbWidth.Value>0) {
                // HtmlTextWriter attaches queued attributes to the next RenderBeginTag call, so
                // href and title must be added before the anchor opens.
                writer.AddAttribute(HtmlTextWriterAttribute.Href,_HRef);
                writer.AddAttribute(HtmlTextWriterAttribute.Title,_Text);
                writer.RenderBeginTag(HtmlTextWriterTag.A);

                // The img tag is opened and closed at once inside the anchor. Only its source is
                // written; ThumbWidth and ThumbHeight are not emitted.
                writer.AddAttribute(HtmlTextWriterAttribute.Src,_ThumbImageUrl);
                writer.RenderBeginTag(HtmlTextWriterTag.Img);
                writer.RenderEndTag();

                writer.RenderEndTag();
            }
        }
    }
}
