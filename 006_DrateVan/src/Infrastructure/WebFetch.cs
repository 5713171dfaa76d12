/*
 * Downloads the body at a URL and returns it as text, or null when any step of the request or the
 * read throws.
 */
using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace DrateVan.Infrastructure
{
    class WebFetch
    {
        /// <summary>
        /// The body is decoded as UTF-8 whatever charset the response declares; HTTP error statuses
        /// throw from GetResponse and so also end in null.
        /// </summary>
        public string GetContent(string url)
        {
            StringBuilder sb = new StringBuilder();
            byte[] buf = new byte[8192];
            string tempString;

            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                using (Stream resStream = response.GetResponseStream())
                {
                    Decoder decoder = Encoding.UTF8.GetDecoder();
                    // Sized by GetMaxCharCount for a full 8192-byte read, so the output of one
                    // chunk always fits.
                    char[] chars = new char[Encoding.UTF8.GetMaxCharCount(buf.Length)];
                    int count = 0;
                    do
                    {
                        count = resStream.Read(buf, 0, buf.Length);
                        // Read returns 0 only at the end of the stream, and that ends the loop.
                        if (count != 0)
                        {
                            // Chunks are decoded as UTF-8 through one decoder, so characters split
                            // across chunk boundaries come through intact.
                            int charCount = decoder.GetChars(buf, 0, count, chars, 0);
                            sb.Append(chars, 0, charCount);
                        }
                    }
                    while (count > 0);
                }

                tempString = sb.ToString();
            }
            catch
            {
                tempString = null;
            }

            return tempString;
        }
    }
}
