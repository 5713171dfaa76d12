using System;
using System.IO;
using System.Web.Hosting;

namespace EntityFramework_4_9381
{
    /// <summary>
    /// The licence cipher of the store (Filters.Lpk): the host names of serv.lpk are kept
    /// encrypted with the licence key of the store's maker. That key is not part of these sources
    /// and none is made here, so no text can be encrypted or decrypted: both calls answer
    /// "Bad Data", as the cipher answers for text it cannot read. No stored entry ever matches,
    /// and Lpk refuses every host and every licence code until the maker's cipher is put back.
    /// </summary>
    public class ef49381
    {
        public const string BadData = "Bad Data";

        public string EncryptText(string text)
        {
            return BadData;
        }

        public string DecryptText(string text)
        {
            return BadData;
        }

        /// <summary>
        /// Days since the store first ran on this host: the age of its licence file
        /// Config/serv.lpk, which Lpk.rDom writes at the first start; 0 before that.
        /// </summary>
        public int GetDemoDaysCount()
        {
            var root = HostingEnvironment.ApplicationPhysicalPath ?? AppDomain.CurrentDomain.BaseDirectory;
            var file = Path.Combine(root, "Config", "serv.lpk");
            if (!File.Exists(file))
            {
                return 0;
            }
            return (int)(DateTime.Now - File.GetCreationTime(file)).TotalDays;
        }
    }
}
