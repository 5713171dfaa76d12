// Stand-in for the Melsatix REST service (melsatix.bg) as 007_Telbebex's MelsatixService and
// MelsatixClient call it, below the base address /melsatix: the user check, the company ID, the
// subscription plan and user, the remaining actions and their log, the newest incoming file and its
// status, the sign-in and the exported documents. Users, companies and files come from the data file;
// the stand-in counts the actions down and marks the files as the program asks.
using System;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace ExchangeServices
{
    internal sealed class MelsatixService
    {
        private readonly MelsatixData _data;

        public MelsatixService(MelsatixData data)
        {
            _data = data;
        }

        public void Handle(HttpListenerContext context, string path)
        {
            var request = context.Request;
            var parts = path.Trim('/').Split('/').Select(Uri.UnescapeDataString).ToArray();
            var route = string.Join("/", parts.Take(4)).ToLowerInvariant();
            lock (_data)
            {
                if (request.HttpMethod == "GET" && path.Equals("/api/Users/isuservalid", StringComparison.OrdinalIgnoreCase))
                    Answer(context, SignedIn(request) != null ? 200 : 401, true);
                else if (request.HttpMethod == "POST" && path.Equals("/api/Users/login", StringComparison.OrdinalIgnoreCase))
                    Login(context);
                else if (request.HttpMethod == "GET" && path.Equals("/api/companies/GetCompanyId", StringComparison.OrdinalIgnoreCase))
                    Text(context, Company(request.QueryString["email"], request.QueryString["companyEIK"])?.Id.ToString() ?? "0");
                else if (request.HttpMethod == "GET" && route == "subscriptions/api/subscriptions/subscriptionplan" && parts.Length == 5)
                    Answer(context, UserByEmail(parts[4]) is MelsatixUser planUser ? new { name = planUser.SubscriptionPlan } : null);
                else if (request.HttpMethod == "GET" && route == "subscriptions/api/users/getuser" && parts.Length == 5)
                    Answer(context, UserByEmail(parts[4]) is MelsatixUser user ? new { identificator = user.Identificator } : null);
                else if (request.HttpMethod == "GET" && route == "subscriptions/api/users/getremainingactioncountofuser" && parts.Length >= 5)
                    Remaining(context, UserByEmail(parts[4]));
                else if (request.HttpMethod == "POST" && route == "subscriptions/api/actionlogs/createactionlog" && parts.Length == 5)
                    LogAction(context, UserByEmail(parts[4]));
                else if (request.HttpMethod == "GET" && path.Equals("/exchange/api/files/getLastFileAsync", StringComparison.OrdinalIgnoreCase))
                    LastFile(context);
                else if (request.HttpMethod == "POST" && path.Equals("/exchange/api/files/updateFileStatus", StringComparison.OrdinalIgnoreCase))
                    UpdateFileStatus(context);
                else if (request.HttpMethod == "POST" && path.Equals("/exchange/api/documents/getExportedDocuments", StringComparison.OrdinalIgnoreCase))
                    ExportedDocuments(context);
                else
                    ExchangeServer.Reply(context, 404, "text/plain", "No Melsatix call " + request.HttpMethod + " " + path);
            }
        }

        private static void Text(HttpListenerContext context, string text)
        {
            ExchangeServer.Reply(context, 200, "text/plain", text);
        }

        private static void Answer(HttpListenerContext context, object value)
        {
            if (value == null)
                ExchangeServer.Reply(context, 404, "application/json", "null");
            else
                ExchangeServer.Reply(context, 200, "application/json", JsonConvert.SerializeObject(value));
        }

        private static void Answer(HttpListenerContext context, int status, object value)
        {
            ExchangeServer.Reply(context, status, "application/json", JsonConvert.SerializeObject(value));
        }

        private MelsatixUser UserByEmail(string email)
        {
            return _data.Users.FirstOrDefault(u => string.Equals(u.Email, email, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The Basic credentials of the request: "email:password", or the e-mail alone.</summary>
        private static string[] Credentials(HttpListenerRequest request)
        {
            var header = request.Headers["Authorization"];
            if (header == null || !header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase)) return null;
            try
            {
                var text = Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6).Trim()));
                return text.Split(new[] { ':' }, 2);
            }
            catch (FormatException)
            {
                return null;
            }
        }

        private MelsatixUser SignedIn(HttpListenerRequest request)
        {
            var credentials = Credentials(request);
            if (credentials == null || credentials.Length < 2) return null;
            var user = UserByEmail(credentials[0]);
            return user != null && user.Password == credentials[1] ? user : null;
        }

        private MelsatixCompany Company(string email, string eik)
        {
            return _data.Companies.FirstOrDefault(c => c.Eik == eik && c.Emails.Any(e => string.Equals(e, email, StringComparison.OrdinalIgnoreCase)));
        }

        private static bool MayActFor(MelsatixCompany company, string email)
        {
            return company != null && company.Emails.Any(e => string.Equals(e, email, StringComparison.OrdinalIgnoreCase));
        }

        private static void Remaining(HttpListenerContext context, MelsatixUser user)
        {
            if (user == null)
                ExchangeServer.Reply(context, 404, "text/plain", string.Empty);
            else
                Text(context, user.RemainingActions.ToString());
        }

        /// <summary>An action log of Count actions lowers the user's remaining actions (not below 0).</summary>
        private static void LogAction(HttpListenerContext context, MelsatixUser user)
        {
            if (user == null)
            {
                ExchangeServer.Reply(context, 404, "text/plain", string.Empty);
                return;
            }
            var log = JObject.Parse(ExchangeServer.ReadBody(context.Request));
            var count = (int?)log["Count"] ?? 0;
            if (count < 0)
            {
                Answer(context, 400, new { error = "Count must not be negative." });
                return;
            }
            user.RemainingActions = Math.Max(0, user.RemainingActions - count);
            Text(context, user.RemainingActions.ToString());
        }

        /// <summary>The newest new file (fileStatus 0) of the company, for a user of the company; null when none.</summary>
        private void LastFile(HttpListenerContext context)
        {
            var email = context.Request.QueryString["email"];
            int.TryParse(context.Request.QueryString["companyId"], out var companyId);
            var company = _data.Companies.FirstOrDefault(c => c.Id == companyId);
            if (!MayActFor(company, email))
            {
                Answer(context, 401, new { error = "The user does not act for the company." });
                return;
            }
            var file = _data.Files.Where(f => f.CompanyId == companyId && f.FileStatus == 0)
                .OrderByDescending(f => f.UploadDate).ThenByDescending(f => f.Id).FirstOrDefault();
            ExchangeServer.Reply(context, 200, "application/json", file == null ? "null" : JsonConvert.SerializeObject(Dto(file)));
        }

        private static object Dto(MelsatixFile file)
        {
            return new
            {
                id = file.Id,
                fileName = file.FileName,
                partnerName = file.PartnerName,
                extension = file.Extension,
                fileSize = file.FileSize,
                dataFiles = file.DataFiles,
                uploadDate = file.UploadDate,
                companyId = file.CompanyId,
                senderEmail = file.SenderEmail,
                fileStatus = file.FileStatus
            };
        }

        private void UpdateFileStatus(HttpListenerContext context)
        {
            var credentials = Credentials(context.Request);
            var body = JObject.Parse(ExchangeServer.ReadBody(context.Request));
            var companyId = (int?)body["companyId"] ?? 0;
            var fileId = (int?)body["fileId"] ?? 0;
            var company = _data.Companies.FirstOrDefault(c => c.Id == companyId);
            if (credentials == null || !MayActFor(company, credentials[0]))
            {
                Answer(context, 401, new { error = "The user does not act for the company." });
                return;
            }
            var file = _data.Files.FirstOrDefault(f => f.Id == fileId && f.CompanyId == companyId);
            if (file == null)
            {
                Answer(context, 404, new { error = "No such file." });
                return;
            }
            file.FileStatus = (int?)body["fileStatus"] ?? file.FileStatus;
            Answer(context, 200, Dto(file));
        }

        /// <summary>Sign-in by e-mail and password (JSON body, or Basic credentials).</summary>
        private void Login(HttpListenerContext context)
        {
            var user = SignedIn(context.Request);
            var text = ExchangeServer.ReadBody(context.Request);
            if (user == null && text.TrimStart().StartsWith("{"))
            {
                var body = JObject.Parse(text);
                var candidate = UserByEmail((string)body["Email"]);
                if (candidate != null && candidate.Password == (string)body["Password"]) user = candidate;
            }
            if (user == null)
                Answer(context, 401, new { error = "Wrong e-mail or password." });
            else
                Answer(context, 200, new { identificator = user.Identificator });
        }

        /// <summary>The files of the company the filter (an XML GetDocumentsFilterDTO) names, for a signed-in user of it.</summary>
        private void ExportedDocuments(HttpListenerContext context)
        {
            var user = SignedIn(context.Request);
            var filter = XDocument.Parse(ExchangeServer.ReadBody(context.Request)).Root;
            var eik = filter?.Elements().FirstOrDefault(e => e.Name.LocalName == "CompanyEIK")?.Value;
            var company = _data.Companies.FirstOrDefault(c => c.Eik == eik);
            if (user == null || !MayActFor(company, user.Email))
            {
                Answer(context, 401, new { error = "The user does not act for the company." });
                return;
            }
            Answer(context, 200, _data.Files.Where(f => f.CompanyId == company.Id).Select(Dto).ToArray());
        }
    }
}
