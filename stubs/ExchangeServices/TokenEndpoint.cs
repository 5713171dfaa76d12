// Stand-in for the Azure AD token endpoint (login.microsoftonline.com/{tenant}/oauth2/v2.0/token) that
// 007_Telbebex's AuthenticationService asks for an OCR API token. A sign-in service is not rebuilt: the
// stand-in takes the client-credentials form, checks that it is complete and answers a new bearer
// token, so that the program can run.
using System;
using System.Net;
using System.Web;
using Newtonsoft.Json;

namespace ExchangeServices
{
    internal sealed class TokenEndpoint
    {
        private const int Lifetime = 3599;

        public void Handle(HttpListenerContext context)
        {
            if (context.Request.HttpMethod != "POST" || !context.Request.Url.AbsolutePath.EndsWith("/oauth2/v2.0/token", StringComparison.OrdinalIgnoreCase))
            {
                ExchangeServer.Reply(context, 404, "text/plain", "POST the token form to /aad/{tenant}/oauth2/v2.0/token.");
                return;
            }
            var form = HttpUtility.ParseQueryString(ExchangeServer.ReadBody(context.Request));
            string error = null;
            if (form["grant_type"] != "client_credentials")
                error = "unsupported_grant_type";
            else if (string.IsNullOrEmpty(form["client_id"]) || string.IsNullOrEmpty(form["client_secret"]))
                error = "invalid_client";
            else if (string.IsNullOrEmpty(form["scope"]))
                error = "invalid_scope";
            if (error != null)
            {
                ExchangeServer.Reply(context, 400, "application/json", JsonConvert.SerializeObject(new { error }));
                return;
            }
            var token = Convert.ToBase64String(Guid.NewGuid().ToByteArray()) + Convert.ToBase64String(Guid.NewGuid().ToByteArray());
            ExchangeServer.Reply(context, 200, "application/json", JsonConvert.SerializeObject(new
            {
                token_type = "Bearer",
                expires_in = Lifetime,
                ext_expires_in = Lifetime,
                access_token = token
            }));
        }
    }
}
