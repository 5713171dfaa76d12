// Stand-in for the outside services that 007_Telbebex's exchange jobs call: the RS.GE waybill
// service (SOAP, /WayBillService/WayBillService.asmx), the Melsatix REST service (/melsatix/...) and
// the Azure AD token endpoint (/aad/{tenant}/oauth2/v2.0/token). One HttpListener at 127.0.0.1
// hands each request to the service its path names. The accounts the services know come from the
// data file (exchange-data.json); what the program sends is kept in memory while the server runs.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace ExchangeServices
{
    public sealed class ExchangeServer : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly WayBillService _wayBills;
        private readonly MelsatixService _melsatix;
        private readonly TokenEndpoint _token = new TokenEndpoint();
        private Thread _loop;

        public ExchangeServer(int port, string dataFile)
        {
            Port = port;
            var data = ExchangeData.Load(dataFile);
            _wayBills = new WayBillService(data.RsGe);
            _melsatix = new MelsatixService(data.Melsatix);
            _listener.Prefixes.Add(BaseAddress + "/");
        }

        public int Port { get; }

        /// <summary>http://127.0.0.1:port, without a closing slash.</summary>
        public string BaseAddress => "http://127.0.0.1:" + Port;

        public void Start()
        {
            _listener.Start();
            _loop = new Thread(Serve) { IsBackground = true, Name = "ExchangeServices" };
            _loop.Start();
        }

        public void Dispose()
        {
            if (_listener.IsListening) _listener.Stop();
            _listener.Close();
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (HttpListenerException)
                {
                    return;
                }
                catch (ObjectDisposedException)
                {
                    return;
                }
                ThreadPool.QueueUserWorkItem(_ => Handle(context));
            }
        }

        private void Handle(HttpListenerContext context)
        {
            var path = context.Request.Url.AbsolutePath;
            try
            {
                if (path.StartsWith("/WayBillService/", StringComparison.OrdinalIgnoreCase))
                    _wayBills.Handle(context);
                else if (path.StartsWith("/melsatix/", StringComparison.OrdinalIgnoreCase))
                    _melsatix.Handle(context, path.Substring("/melsatix".Length));
                else if (path.StartsWith("/aad/", StringComparison.OrdinalIgnoreCase))
                    _token.Handle(context);
                else
                    Reply(context, 404, "text/plain", "No service at " + path);
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine("{0} {1}: {2}", context.Request.HttpMethod, path, ex);
                try
                {
                    Reply(context, 500, "text/plain", ex.Message);
                }
                catch (Exception)
                {
                    // the answer was already under way
                }
            }
        }

        internal static string ReadBody(HttpListenerRequest request)
        {
            using (var reader = new StreamReader(request.InputStream, request.ContentEncoding ?? Encoding.UTF8))
                return reader.ReadToEnd();
        }

        internal static void Reply(HttpListenerContext context, int status, string contentType, string body)
        {
            var bytes = Encoding.UTF8.GetBytes(body ?? string.Empty);
            context.Response.StatusCode = status;
            context.Response.ContentType = contentType + "; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.OutputStream.Close();
        }
    }

    internal static class Program
    {
        private static int Main(string[] args)
        {
            var port = args.Length > 0 ? int.Parse(args[0]) : 8731;
            var dataFile = args.Length > 1
                ? args[1]
                : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "exchange-data.json");
            using (var server = new ExchangeServer(port, dataFile))
            {
                server.Start();
                Console.WriteLine("RS.GE waybills: {0}/WayBillService/WayBillService.asmx", server.BaseAddress);
                Console.WriteLine("Melsatix:       {0}/melsatix", server.BaseAddress);
                Console.WriteLine("Token endpoint: {0}/aad/{{tenant}}/oauth2/v2.0/token", server.BaseAddress);
                Console.WriteLine("Ctrl+C stops.");
                var stop = new ManualResetEvent(false);
                Console.CancelKeyPress += (s, e) =>
                {
                    e.Cancel = true;
                    stop.Set();
                };
                stop.WaitOne();
            }
            return 0;
        }
    }
}
