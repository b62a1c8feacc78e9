/*
 * Gzip-compresses strings to bytes and back, using UTF-8 for the text on both sides; both
 * directions move data through the shared CopyTo loop.
 */
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;

namespace EvteTo.MP.RestBase.Shared.Helpers
{
    public class CompressionHelper
    {
        public static void CopyTo(Stream src, Stream dest)
        {
            byte[] bytes = new byte[4096];

            int cnt;

            // Copies in 4096-byte chunks until Read returns 0, which marks the end of the stream.
            while ((cnt = src.Read(bytes, 0, bytes.Length)) != 0)
            {
                dest.Write(bytes, 0, cnt);
            }
        }

        public static byte[] Zip(string str)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(str);

            using (var msi = new MemoryStream(bytes))
            using (var mso = new MemoryStream())
            {
                using (var gs = new GZipStream(mso, CompressionMode.Compress))
                {
                    // The GZipStream is disposed before mso.ToArray so its final block and footer
                    // get written; ToArray still works after the memory stream is closed.
                    CopyTo(msi, gs);
                }

                return mso.ToArray();
            }
        }

        public static string Unzip(byte[] bytes)
        {
            using (var msi = new MemoryStream(bytes))
            using (var mso = new MemoryStream())
            {
                using (var gs = new GZipStream(msi, CompressionMode.Decompress))
                {
                    CopyTo(gs, mso);
                }

                return Encoding.UTF8.GetString(mso.ToArray());
            }
        }
    }
}
