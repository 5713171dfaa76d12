using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace DrateVan.Infrastructure
{
    class WebFetch
    {
        /// <summary>
        /// Returns the whole response body, or null if the request or the read throws.
        /// </summary>
        public string GetContent(string url)
        {
            StringBuilder sb = new StringBuilder();
            byte[] buf = new byte[8192];
            string tempString;

            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                Stream resStream = response.GetResponseStream();

                int count = 0;
                do
                {
                    count = resStream.Read(buf, 0, buf.Length);
                    if (count != 0)
                    {
                        // Each chunk is decoded on its own as ASCII, so bytes above 127 do not
                        // come through as the original characters.
                        tempString = System.Text.Encoding.ASCII.GetString(buf, 0, count);
                        sb.Append(tempString);
                    }
                }
                while (count > 0);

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
