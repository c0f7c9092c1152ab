/*
 * Utility helpers that locate the working folder for web or desktop hosts, replace file-system
 * reserved characters in names, and crop images to a target aspect ratio. The image overloads all
 * funnel into the one that takes an Image and returns a new Bitmap. The file-path wrappers load
 * and dispose the source, then either return the result or save it.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.UI;

namespace CALNELIA {
    /// <summary>
    /// 工具类
    /// </summary>
    public class Tools {

        /// <summary>
        /// 根据服务器IIS配置信息取得当前目录路径
        /// </summary>
        internal static string CurrentFolder {
            // Tries the web request's mapped folder first. Outside a request HttpContext.Current
            // is null and the access throws, so it falls back to the Windows Forms startup path
            // and then to the process's current directory.
            get {
                string result;
                try {
                    result = HttpContext.Current.Server.MapPath(".");
                } catch {
                    try {
                        result = System.Windows.Forms.Application.StartupPath;
                    } catch {
                        result = Directory.GetCurrentDirectory();
                    }
                }
                return result;
            }
        }

        /// <summary>
        /// 文件系统保留字符过滤
        /// </summary>
        internal static string FileSystemStringFilter(string name) {
            // After trimming, each reserved character becomes one underscore, so ' a/b:c ' gives
            // 'a_b_c' and 'a//b' gives 'a__b'. A null name throws NullReferenceException.
            return string.Join("_", name.Trim().Split('/', '\\', ':', '*', '?', '"', '|', '<', '>'));
        }

        /// <summary>
        /// 修正获取图片的偏移并剪裁
        /// </summary>
        public static Image FixImageCut(string imageFileName, int w, int h, int offset, bool returnSize) {
            // A missing file returns null. The source image is disposed, and the caller owns the
            // returned image.
            if (!File.Exists(imageFileName)) return null;
            System.Drawing.Image img = System.Drawing.Image.FromFile(imageFileName);
            System.Drawing.Image imgN = FixImageCut(img, w, h, offset, returnSize);
            img.Dispose();
            return imgN;
        }

        /// <summary>
        /// 根据指定的宽高以偏移修剪并缩放图片
        /// </summary>
        public static void FixImageCut(Image i, string targetFileName, int w, int h, int offset, bool returnSize) {
            // Disposes only the result; the caller keeps ownership of i.
            System.Drawing.Image imgN = FixImageCut(i, w, h, offset, returnSize);
            imgN.Save(targetFileName);
            imgN.Dispose();
        }

        /// <summary>
        /// 根据指定的宽高以偏移修剪并缩放图片
        /// </summary>
        public static void FixImageCut(string imageFileName, string targetFileName, int w, int h, int offset, bool returnSize) {
            if (!File.Exists(imageFileName)) return;
            System.Drawing.Image img = System.Drawing.Image.FromFile(imageFileName);
            System.Drawing.Image imgN = FixImageCut(img, w, h, offset, returnSize);
            img.Dispose();
            imgN.Save(targetFileName);
            imgN.Dispose();
        }//

        /// <summary>
        /// 根据指定的宽高以偏移修剪并缩放图片
        /// </summary>
        public static Image FixImageCut(Image i, int w, int h, int offset, bool returnSize) {
            // offset is taken modulo 101 and scaled to a fraction, so 50 gives 0.5 and 150 gives
            // 0.49. A negative offset gives a negative fraction because % keeps the sign.
            double percent = (offset % 101) / 100.0;
            // True when the source is wider than the target ratio: the crop then keeps the full
            // height and trims the width, otherwise it keeps the full width and trims the height.
            bool isWidth = (double)i.Width / (double)i.Height > (double)w / (double)h;

            // Crop size in source pixels: an 800x400 source with a 100x100 target is wider, so the
            // crop is 100/100*400 = 400 wide and 400 high.
            int[] sizeArray = isWidth ? new int[] { (int)((double)w / h * i.Height), i.Height }
                : new int[] { i.Width, (int)((double)h / w * i.Width) };

            // returnSize true draws into exactly w by h pixels; false keeps the crop's own size,
            // 400x400 in the example.
            Image result = returnSize ? new Bitmap(w, h) : new Bitmap(sizeArray[0], sizeArray[1]);
            // Start of the crop along the trimmed axis is the centred margin scaled by (1 +
            // percent). In the example the margin is (800-400)/2 = 200, so offset 0 starts at
            // x=200 (centred) and offset 50 starts at 300.
            int x = isWidth ? (int)(((double)i.Width - sizeArray[0]) / 2 * (1 + percent))
                : (int)(((double)i.Height - sizeArray[1]) / 2 * (1 + percent));
            int[] beginPoint = isWidth ? new int[] { x, 0 } : new int[] { 0, x };

            Graphics g = Graphics.FromImage(result);

            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High;
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            g.Clear(Color.Black);
            g.DrawImage(i,
                //要绘制的目标图片
                new Rectangle(0, 0, result.Width, result.Height),
                //原图在目标图中的绘制范围
                new Rectangle(beginPoint[0] + 2, beginPoint[1] + 2, (int)(sizeArray[0] * 0.95), (int)(sizeArray[1] * 0.95)),
                //要绘制的原图像坐标范围
                GraphicsUnit.Pixel //度量单位：像素
                );

            g.Dispose();

            return result;
        }
    }//
}
