/*
 * Gzip-compresses a whole file. The source is read fully into memory, compressed into a memory
 * stream, and the compressed bytes are written to the target, which is created or overwritten. The
 * single-argument overload writes next to the source with '.gz' appended, so 'log.txt' becomes
 * 'log.txt.gz'.
 */
using System;
using System.Linq;
using System.IO;
using System.IO.Compression;

namespace CALNELIA {
    /// <summary>
    /// 使用GZip算法对流进行压缩或者解压
    /// </summary>
    public class GZip {
        /// <summary>
        /// GZip算法压缩文件
        /// </summary>
        /// <param name="targetFile">要压缩的目标文件名</param>
        /// <param name="compressFile">压缩以后的文件名</param>
        public static void Compress(string targetFile,string compressFile) {
            using (FileStream fs = new FileStream(targetFile, FileMode.Open,FileAccess.Read,FileShare.Read)) {
                byte[] buffer = new byte[fs.Length];
                int count = fs.Read(buffer, 0, buffer.Length);

                // A single Read is expected to fill the buffer; a short read raises an exception
                // instead of compressing partial data.
                if (count != buffer.Length) {
                    fs.Close();
                    throw new Exception("Unable to read data from file");
                }

                MemoryStream ms = new MemoryStream();
                // leaveOpen is true, so closing the GZipStream writes the final compressed block
                // and trailer but leaves ms readable for ToArray.
                GZipStream gZipStream = new GZipStream(ms, CompressionMode.Compress, true);
                gZipStream.Write(buffer, 0, buffer.Length);
                gZipStream.Close();
                gZipStream.Dispose();

                ms.Seek(0, SeekOrigin.Begin);

                using (FileStream csStream = new FileStream(compressFile, FileMode.Create)) {
                    byte[] cBuffer = ms.ToArray();
                    csStream.Write(cBuffer, 0, cBuffer.Length);
                    csStream.Flush();
                    csStream.Seek(0, SeekOrigin.Begin);

                    csStream.Close();
                    csStream.Dispose();
                }
            }
        }

        public static void Compress(string targetFile) {
            Compress(targetFile, string.Format("{0}.gz", targetFile));
        }
    }
}
