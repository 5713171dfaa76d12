/*
 * End-to-end tests that run the store under its start script, against a private copy of the site,
 * and talk to it over HTTP. The constructor copies src into a temp folder, leaving out obj folders
 * and Config so no earlier setup remains. It then runs start.sh with the port, site and run folder
 * passed in environment variables. Dispose stops the server and deletes both folders. The tests
 * post a generated App.config to the setup page and check the redirect, the saved file and the
 * page shown afterwards.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using Xunit;

namespace DrateVan.Tests
{
    /// <summary>
    /// The store as start.sh serves it (fastcgi-mono-server4 behind nginx), from a copy of the
    /// site so the uploads stay out of the sources.
    /// </summary>
    public class HostTests : IDisposable
    {
        /// <summary>
        /// A fixed port shared by every test; xUnit runs the tests of one class one after another,
        /// so only one server holds it at a time.
        /// </summary>
        private const int Port = 18061;
        private readonly string site = Path.Combine(Path.GetTempPath(), "dratevan-site-" + Guid.NewGuid().ToString("N"));
        private readonly string run;
        /// <summary>
        /// Found once for the class by walking up from the test binaries to the first folder that
        /// holds start.sh.
        /// </summary>
        private static readonly string Part = FindPart();

        private static string FindPart()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null && !File.Exists(Path.Combine(dir.FullName, "start.sh")))
            {
                dir = dir.Parent;
            }
            // Reaching the file system root without finding start.sh fails the type initializer,
            // so every test in the class fails.
            return dir?.FullName ?? throw new InvalidOperationException("006_DrateVan/start.sh not found");
        }

        public HostTests()
        {
            // The run folder sits beside the site copy with a "-run" suffix, and Dispose deletes
            // it as well.
            run = site + "-run";
            Copy(Path.Combine(Part, "src"), site);
            // Removing Config lets the copied site start as not set up, which the tests need in
            // order to see the setup page.
            if (Directory.Exists(Path.Combine(site, "Config")))
            {
                Directory.Delete(Path.Combine(site, "Config"), true);
            }
            Script("start");
        }

        public void Dispose()
        {
            Script("stop");
            Directory.Delete(site, true);
            Directory.Delete(run, true);
        }

        private static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (var file in Directory.GetFiles(from))
            {
                File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
            }
            // obj folders are skipped at every level of the recursion.
            foreach (var dir in Directory.GetDirectories(from).Where(d => Path.GetFileName(d) != "obj"))
            {
                Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
            }
        }

        private void Script(string argument)
        {
            // Only "stop" is passed on; any other argument runs the script with no argument, which
            // is how the constructor starts the server.
            var info = new ProcessStartInfo("bash", "\"" + Path.Combine(Part, "start.sh") + "\" " + (argument == "stop" ? "stop" : ""))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            };
            info.EnvironmentVariables["DRATEVAN_PORT"] = Port.ToString();
            info.EnvironmentVariables["DRATEVAN_SITE"] = site;
            info.EnvironmentVariables["DRATEVAN_RUN_DIR"] = run;
            using (var process = Process.Start(info))
            {
                // The script's combined output is kept so a failing exit code can show it in the
                // assertion message.
                var output = process.StandardOutput.ReadToEnd() + process.StandardError.ReadToEnd();
                // Start or stop gets two minutes, and a nonzero exit fails the test with the
                // script's output.
                Assert.True(process.WaitForExit(120000), "start.sh did not finish");
                Assert.True(process.ExitCode == 0, "start.sh " + argument + ": " + output);
            }
        }

        /// <summary>
        /// The warehouse program's App.config: SQL Server (OLE) at the server given, values
        /// encrypted as the program writes them, posted to the setup page.
        /// </summary>
        private static HttpResponseMessage PostAppConfig(HttpClient http, string server)
        {
            // Each key=value pair becomes an appSettings entry whose value is encrypted with
            // Crypto.EncryptText; between tests, only the server name differs.
            var appConfig = "<?xml version=\"1.0\"?><configuration><appSettings>" +
                            string.Concat(new[] { "Language=1", "DatabaseType=3", "ServerName=" + server, "DatabaseName=telbebex", "UserName=sa", "UserPassword=x" }
                                .Select(x => x.Split('='))
                                .Select(x => "<add key=\"" + x[0] + "\" value=\"" + Telbebex.Common.Crypto.EncryptText(x[1]) + "\" />")) +
                            "</appSettings></configuration>";
            var form = new MultipartFormDataContent();
            // The file goes in a multipart field named appConfigFile, posted to the site root.
            form.Add(new StringContent(appConfig), "appConfigFile", "App.config");
            return http.PostAsync("http://127.0.0.1:" + Port + "/", form).Result;
        }

        private static HttpClient Client()
        {
            // Redirects are not followed, so the tests can check the 302 and its Location
            // themselves.
            return new HttpClient(new HttpClientHandler { AllowAutoRedirect = false }) { Timeout = TimeSpan.FromSeconds(120) };
        }

        [Fact]
        public void BeforeSetupThePagesAskForTheAppConfigAndTakeIt()
        {
            using (var http = Client())
            {
                var page = http.GetAsync("http://127.0.0.1:" + Port + "/Admin/License").Result;
                Assert.Equal(HttpStatusCode.OK, page.StatusCode);
                Assert.Contains("Store setup", page.Content.ReadAsStringAsync().Result);

                // No SQL Server answers at 127.0.0.1 here, so the store keeps asking.
                var posted = PostAppConfig(http, "127.0.0.1");

                // The site stores the file and redirects to /Home/Config even though no database
                // answers.
                Assert.Equal(HttpStatusCode.Found, posted.StatusCode);
                Assert.EndsWith("/Home/Config", posted.Headers.Location.ToString());
                Assert.True(File.Exists(Path.Combine(site, "Config", "App.config")));
                // Location may be relative, so it is resolved against the site's base address.
                var again = http.GetAsync(new Uri(new Uri("http://127.0.0.1:" + Port), posted.Headers.Location)).Result.Content.ReadAsStringAsync().Result;
                Assert.Contains("Store setup", again);
                Assert.Contains("cannot be reached", again);
            }
        }

        /// <summary>A server that is not SQL Server (MariaDB's port): the old App.config is put back.</summary>
        [Fact]
        public void AnAppConfigNamingAnotherServerIsRefusedAndTheOldOneKept()
        {
            using (var http = Client())
            {
                // A first post stores an App.config, so there is an old file to keep.
                PostAppConfig(http, "127.0.0.1");
                var old = File.ReadAllText(Path.Combine(site, "Config", "App.config"));

                // The server name carries a port after a comma, the form a SQL Server address
                // takes.
                var posted = PostAppConfig(http, "127.0.0.1,3306");

                Assert.Equal(HttpStatusCode.Found, posted.StatusCode);
                Assert.EndsWith("/Home/Config", posted.Headers.Location.ToString());
                // The stored file must be exactly the one from the first post.
                Assert.Equal(old, File.ReadAllText(Path.Combine(site, "Config", "App.config")));
                var again = http.GetAsync(new Uri(new Uri("http://127.0.0.1:" + Port), posted.Headers.Location)).Result.Content.ReadAsStringAsync().Result;
                Assert.Contains("cannot be reached", again);
            }
        }
    }
}
