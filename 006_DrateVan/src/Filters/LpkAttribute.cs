/*
 * Restricts the application to licensed host names, kept as encoded entries in a serv.lpk file
 * under a given folder. rDom reads that file into the shared static Domains array, writing a
 * default file first if none exists. lpk encodes an incoming host and looks for it there, and the
 * filter redirects when the host is absent. Svl appends a checked entry and Dvl removes entries;
 * both reload Domains through rDom, so rDom must have run before lpk or Svl read Domains.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Web;
using System.Web.Mvc;
using System.Linq;
using System.Web.Routing;
using System.Text.RegularExpressions;
using EntityFramework_4_9381;

namespace DrateVan.Filters
{
    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Method, AllowMultiple = false, Inherited = true)]
    public class LpkAttribute : ActionFilterAttribute
    {
        public override void OnActionExecuting(ActionExecutingContext filterContext)
        {
            // An unlisted host is sent to login, with a return URL of the license page, instead of
            // reaching the action.
            if (!Lpk.lpk(filterContext.RequestContext.HttpContext.Request.Url.Host))
            {
                filterContext.Result = new RedirectResult("~/Account/Login/?returnUrl=/Admin/License");
            }
        }
    }

    public class Lpk
    {
        public const string DomainsSeparator = " ";

        private static ef49381 _ef49381 = new ef49381();
        private static string[] _domains;
        public static string[] Domains
        {
            get { return _domains; }
            set { _domains = value; }
        }

        public static List<string> DomainNames
        {
            get
            {
                var domainNames = new List<string>();
                foreach (var domain in Domains)
                {
                    try
                    {
                        // An entry whose decoded length is not a multiple of three makes ConvertOp
                        // throw ArgumentException. That entry is logged and left out of the list,
                        // so the property as a whole does not fail.
                        domainNames.Add(ConvertOp(_ef49381.DecryptText(domain)));
                    }
                    catch (ArgumentException ae)
                    {
                        ErrorReport.LogError(ae);
                    }
                }
                return domainNames;
            }
        }

        public static string ConvertSp(string input)
        {
            string returnVal = String.Empty;
            input = input.ToLower();

            if (input == "localhost" || input == "127.0.0.1")
            {
                if (_ef49381.GetDemoDaysCount() > 30)
                {
                    return "Bad Data";
                }
            }

            for (int i = 0; i <= input.Length - 1; i++)
            {
                returnVal += String.Format("{0:000}", input[i] + i);
            }

            return returnVal;
        }

        /// <summary>
        /// Reverses ConvertSp. It splits the text into three-digit groups and subtracts each
        /// group's index before turning it back into a character, so "097099" gives 97 and 99-1=98,
        /// that is "ab".
        /// </summary>
        public static string ConvertOp(string input)
        {
            string returnvalue = string.Empty;
            if (input.Length % 3 != 0)
            {
                throw new ArgumentException("Invalid customer serial number!");
            }

            string convertedString = string.Empty;
            List<string> result = new List<string>();
            for (int i = 0; i <= input.Length - 1; i = i + 3)
            {
                for (int j = i; j <= i + 2; j++)
                {
                    returnvalue = returnvalue + input[j];
                }
                result.Add(returnvalue);
                returnvalue = "";
            }

            for (int i = 0; i <= result.Count() - 1; i++)
            {
                convertedString = convertedString + (Convert.ToChar(Convert.ToInt32(result[i]) - i));
            }

            return convertedString;
        }

        public static bool cDef(string path)
        {
            try
            {
                StreamWriter SW = new StreamWriter(path);
                SW.Write("iacL23pykSRtExAyyd7z20QrfdRnnildCP1tWTEL9C0= /Jt46aI2Km+oniUmfRB4GF0uem+oCFWCnwogA/Y4pjM=");
                SW.Close();
                return true;
            }
            catch (Exception ex)
            {
                ErrorReport.LogError(ex);
            }
            return false;
        }

        public static bool rDom(string path)
        {
            // The file name is appended directly, so path must already end with a directory
            // separator, as the "~/Config/" mapping does.
            path += "serv.lpk";

            if (!File.Exists(path) && !cDef(path))
            {
                return false;
            }

            var sr = new StreamReader(path);
            var input = sr.ReadToEnd().ToString();
            sr.Close();

            if (Domains != null)
            {
                lock (Domains)
                {
                    Domains = input.Split(DomainsSeparator.ToCharArray(),
                        StringSplitOptions.RemoveEmptyEntries);
                }
            }
            else
            {
                Domains = input.Split(DomainsSeparator.ToCharArray(),
                    StringSplitOptions.RemoveEmptyEntries);
            }

            return true;
        }

        public static bool lpk(string host)
        {
            var rx = new Regex("^www.");
            host = rx.Replace(host, "");
            host = ConvertSp(host);

            for (var i = 0; i <= Domains.Length - 1; i++)
            {
                // Compares the encoded host with each entry, first exactly and then ignoring case.
                // If Domains is still null, this throws NullReferenceException.
                if (_ef49381.EncryptText(host).Equals(Domains[i]) || _ef49381.EncryptText(host).ToLower().Equals(Domains[i].ToLower()))
                {
                    return true;
                }
            }

            return false;
        }

        public static bool Svl(string l, string p)
        {
            bool succes = true;
            try
            {
                // An entry that is already present is not added again, and the method still
                // returns true.
                var tmp = new ArrayList(Domains);
                if (!tmp.Contains(l))
                {
                    var cur = _ef49381.DecryptText(l);
                    if (cur == "Bad Data")
                    {
                        throw new ArgumentException();
                    }
                    // This call is made only for its check. Text that decodes to "Bad Data", or to
                    // a length that is not a multiple of three, throws ArgumentException, which is
                    // logged and returns false without touching the file.
                    ConvertOp(cur);

                    StreamWriter SW;
                    SW = new StreamWriter(p + "serv.lpk", true);
                    // The separator keeps the new entry a separate token when rDom splits the
                    // file.
                    SW.Write(Lpk.DomainsSeparator + l);
                    SW.Close();

                    rDom(p);
                }
            }
            catch (ArgumentException argex)
            {
                ErrorReport.LogError(argex);
                return false;
            }
            return succes;
        }

        public static void Dvl(string[] input, string p)
        {
            string cur;
            string enc;
            StreamReader SR;
            SR = new StreamReader(p + "serv.lpk");
            string inp = SR.ReadToEnd();
            SR.Close();

            foreach (string cdname in input)
            {
                // Names are encoded as lpk does, but without stripping www, and every occurrence
                // of the result is cut from the text. Leftover separators become empty entries,
                // which rDom drops.
                cur = ConvertSp(cdname);
                enc = _ef49381.EncryptText(cur);
                inp = inp.Replace(enc, "");
            }

            StreamWriter SW;
            SW = new StreamWriter(p + "serv.lpk", false);
            SW.Write(inp);
            SW.Close();

            rDom(p);
        }
    }
}
