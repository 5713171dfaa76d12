/*
 * Sets up and tears down a web application's hosting on the local IIS during installation, as an
 * Installer that .NET installer tooling picks up. Before install it finds the Windows version,
 * enables IIS (Pkgmgr or DISM, or the component manager with a generated answer file for the
 * Windows2K3 value), registers ASP.NET and then creates the pool and site with appcmd, or runs a
 * setup batch file for the Windows2K3 value. After install it copies "Web Content" into the web
 * folder and grants write access on two subfolders. Uninstall and Rollback both remove the pool
 * and site and the non-data web content. Every external tool runs through RunCommandLineTask,
 * which blocks until the tool exits.
 */
using System.ComponentModel;
using System.Collections;
using System;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Configuration.Install;
using Microsoft.Win32;

namespace CustomActions
{
    /// <summary>
    /// Setting this to true lets installer tools such as InstallUtil and setup-project custom
    /// actions find and run this Installer.
    /// </summary>
    [System.ComponentModel.RunInstallerAttribute(true)]
    public class CustomActions : System.Configuration.Install.Installer
    {
        /// <summary>
        /// Appended directly to the "setupdir" parameter, which therefore has to end with a path
        /// separator.
        /// </summary>
        private const String LOG_FILE = "EcommerceProSetup.log";
        private const String MESSAGE_BOX_TITLE = "Telbebex E-commerce Pro Setup";
        /// <summary>
        /// The same pool name is used to create the pool, bind the site to it and delete it, so all
        /// three stay in step.
        /// </summary>
        private const String APP_POOL_NAME = "ecommercepro";
        /// <summary>
        /// Used by appcmd both as the site name and, with a trailing slash, as the root application
        /// path ("ecommercepro/").
        /// </summary>
        private const String WEBSITE_NAME = "ecommercepro";
        /// <summary>
        /// Passed as the /id of the new site in CreateWebSite.
        /// </summary>
        private const String WEBSITE_ID = "100";
        /// <summary>
        /// Only used to build webSiteBindings.
        /// </summary>
        private const Int32 WEBSITE_PORT = 8080;

        /// <summary>
        /// The numeric order matters: BeforeInstall rejects anything below Windows2K3 (10) and
        /// takes the appcmd path from Vista (11) upward. Unknown is 1, so an unrecognised system is
        /// always rejected; for example WindowsXP is 9 and is rejected, while Windows7 is 13 and
        /// gets a site.
        /// </summary>
        private enum OSVersion : byte
        {
            Unknown = 1,
            Windows95,
            Windows98,
            Windows98SE,
            WindowsMe,
            WindowsNT351,
            WindowsNT4,
            Windows2K,
            WindowsXP,
            Windows2K3,
            Vista,
            Windows2008Server,
            Windows7,
            Windows8,
            Windows2012Server,
            Windows10
        }

        /// <summary>
        /// Failure texts are appended here by StartSysOcMgr and by the IIS-enabling catch in
        /// BeforeInstall.
        /// </summary>
        private String errorMessage = "";
        private String webSiteBindings = "http/*:" + CustomActions.WEBSITE_PORT + ":";

        /// <summary>
        /// Installer.Install raises BeforeInstall and then AfterInstall, so IIS and the site are
        /// prepared before the content is copied and its permissions are set.
        /// </summary>
        public CustomActions()
        {
            this.BeforeInstall += new System.Configuration.Install.InstallEventHandler(CustomActions_BeforeInstall);
            this.AfterInstall += new System.Configuration.Install.InstallEventHandler(CustomActions_AfterInstall);
        }


        /// <summary>
        /// Only called from BeforeInstall for values other than Windows2K3, and unsupported values
        /// never get this far. Vista and Windows7 use Pkgmgr; every other value falls to DISM.
        /// </summary>
        private void IISInstall()
        {
            OSVersion os_ver = GetOSVersion();

            switch (os_ver)
            {
                case OSVersion.Vista:
                case OSVersion.Windows7:
                    {
                        // Pkgmgr takes a single /iu: argument with the update names separated by
                        // semicolons, and /norestart stops it from rebooting.
                        string arguments = "/norestart /iu:"
							+ "IIS-WebServerRole;"
							+ "IIS-WebServer;"
							+ "IIS-CommonHttpFeatures;"
							+ "IIS-StaticContent;"
							+ "IIS-DefaultDocument;"
							+ "IIS-DirectoryBrowsing;"
							+ "IIS-HttpErrors;"
							+ "IIS-HttpRedirect;"
							+ "IIS-ApplicationDevelopment;"
							+ "IIS-ASPNET;"
							+ "IIS-NetFxExtensibility;"
							+ "IIS-ISAPIExtensions;"
							+ "IIS-ISAPIFilter;"
							+ "IIS-HealthAndDiagnostics;"
							+ "IIS-HttpLogging;"
							+ "IIS-LoggingLibraries;"
							+ "IIS-RequestMonitor;"
							+ "IIS-HttpTracing;"
							+ "IIS-CustomLogging;"
							+ "IIS-Security;"
							+ "IIS-BasicAuthentication;"
							+ "IIS-URLAuthorization;"
							+ "IIS-RequestFiltering;"
							+ "IIS-IPSecurity;"
							+ "IIS-Performance;"
							+ "IIS-HttpCompressionStatic;"
							+ "IIS-HttpCompressionDynamic;"
							+ "IIS-WebServerManagementTools;"
							+ "IIS-ManagementConsole;"
							+ "IIS-ManagementScriptingTools;"
							+ "IIS-ManagementService;"
							+ "IIS-IIS6ManagementCompatibility;"
							+ "IIS-Metabase;"
							+ "IIS-WMICompatibility;"
							+ "IIS-LegacyScripts;"
							+ "IIS-LegacySnapIn;"
							+ "WAS-WindowsActivationService;"
							+ "WAS-ProcessModel;"
							+ "WAS-NetFxEnvironment;"
							+ "WAS-ConfigurationAPI";                        

                        // Runs synchronously, so the features are enabled before BeforeInstall
                        // goes on to register ASP.NET and call appcmd.
                        RunCommandLineTask(Environment.SystemDirectory + "\\Pkgmgr.exe", arguments);                        
                    }
                    break;
                
                // Windows2008Server and any other value share the DISM block.
                case OSVersion.Windows2008Server:
                default:
                    {
                        // /Online targets the running system, and /All makes DISM also enable each
                        // parent feature that a listed feature needs.
                        String arguments = 
                                  "/Online /NoRestart /Enable-Feature /All"
                                  + " /FeatureName:IIS-ApplicationDevelopment"
                                  + " /FeatureName:IIS-ASP"
                                  + " /FeatureName:IIS-ASPNET"
                                  + " /FeatureName:IIS-BasicAuthentication"
                                  + " /FeatureName:IIS-CommonHttpFeatures"
                                  + " /FeatureName:IIS-CustomLogging"
                                  + " /FeatureName:IIS-DefaultDocument"
                                  + " /FeatureName:IIS-DigestAuthentication"
                                  + " /FeatureName:IIS-DirectoryBrowsing"
                                  + " /FeatureName:IIS-HealthAndDiagnostics"
                                  + " /FeatureName:IIS-HttpCompressionStatic"
                                  + " /FeatureName:IIS-HttpErrors"
                                  + " /FeatureName:IIS-HttpLogging"
                                  + " /FeatureName:IIS-HttpRedirect"
                                  + " /FeatureName:IIS-HttpTracing"
                                  + " /FeatureName:IIS-IIS6ManagementCompatibility"
                                  + " /FeatureName:IIS-IISCertificateMappingAuthentication"
                                  + " /FeatureName:IIS-IPSecurity"
                                  + " /FeatureName:IIS-ISAPIExtensions"
                                  + " /FeatureName:IIS-ISAPIFilter"
                                  + " /FeatureName:IIS-LegacyScripts"
                                  + " /FeatureName:IIS-LegacySnapIn"
                                  + " /FeatureName:IIS-LoggingLibraries"
                                  + " /FeatureName:IIS-ManagementConsole"
                                  + " /FeatureName:IIS-ManagementScriptingTools"
                                  + " /FeatureName:IIS-ManagementService"
                                  + " /FeatureName:IIS-Metabase"
                                  + " /FeatureName:IIS-NetFxExtensibility"
                                  + " /FeatureName:IIS-Performance"
                                  + " /FeatureName:IIS-RequestFiltering"
                                  + " /FeatureName:IIS-RequestMonitor"
                                  + " /FeatureName:IIS-Security"
                                  + " /FeatureName:IIS-ServerSideIncludes"
                                  + " /FeatureName:IIS-StaticContent"
                                  + " /FeatureName:IIS-URLAuthorization"
                                  + " /FeatureName:IIS-WebServer"
                                  + " /FeatureName:IIS-WebServerManagementTools"
                                  + " /FeatureName:IIS-WebServerRole"
                                  + " /FeatureName:IIS-WindowsAuthentication"
                                  + " /FeatureName:IIS-WMICompatibility"
                                  + " /FeatureName:NetFx4Extended-ASPNET45";

						// Appends the ASP.NET 4.5 features for these four values; for example
						// Windows10 gets them, while Vista and Windows7 never reach this block.
						if (os_ver == OSVersion.Windows2008Server
						|| os_ver == OSVersion.Windows8
						|| os_ver == OSVersion.Windows2012Server
						|| os_ver == OSVersion.Windows10
						)
						{
							arguments += " /featurename:IIS-ASPNET45 /FeatureName:NetFx4Extended-ASPNET45";
						}

                        // A 32-bit process on 64-bit Windows has System32 redirected to the 32-bit
                        // folder, so the SysNative alias is used to reach the native DISM. Without
                        // it the 32-bit DISM would run and could fail to service the 64-bit
                        // system.
                        String dismDir = (Environment.Is64BitOperatingSystem && !Environment.Is64BitProcess)
                            ? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "SysNative")
                            : Environment.SystemDirectory;
                        RunCommandLineTask(Path.Combine(dismDir, "DISM.EXE"), arguments);
                    }
                    break;                
            }
        }

        /// <summary>
        /// Starts the tool with the "runas" verb, which asks Windows for elevation through the
        /// shell, and then blocks until the tool exits. Exceptions from Start, such as a missing
        /// executable, reach the caller, which is why most callers wrap this in try/catch. The
        /// window is hidden unless a style is passed.
        /// </summary>
        private static void RunCommandLineTask(String commandFile, String arguments,
                                                 ProcessWindowStyle style = ProcessWindowStyle.Hidden)
        {
            var process = new Process();
            var startInfo = new ProcessStartInfo();

            startInfo.WindowStyle = style;
            startInfo.FileName = commandFile;
            startInfo.Arguments = arguments;
            startInfo.Verb = "runas";
            process.StartInfo = startInfo;
            process.Start();
            process.WaitForExit();
        }

        /// <summary>
        /// Maps Environment.OSVersion to the enum by platform, then by major and minor version; for
        /// example NT 6.1 gives Windows7 and NT 10.0 gives Windows10. Any pair not listed gives
        /// Unknown.
        /// </summary>
        private static OSVersion GetOSVersion()
        {
            OperatingSystem OS = null;
            // Only a starting value; each branch below assigns a real member.
            OSVersion OSVer = (OSVersion)0;

            OS = Environment.OSVersion;
            switch (OS.Platform)
            {
                case PlatformID.Win32Windows:
                    // The 9x family is told apart by the minor number alone: 0, 10 and 90.
                    switch (OS.Version.Minor)
                    {

                        case 0:
                            OSVer = OSVersion.Windows95;
                            break;
                        case 10:
                            String revision = OS.Version.Revision.ToString();
                            if (revision == "2222A")
                            {
                                OSVer = OSVersion.Windows98SE;
                            }
                            else
                            {
                                OSVer = OSVersion.Windows98;
                            }
                            break;
                        case 90:
                            OSVer = OSVersion.WindowsMe;
                            break;
                        default:
                            OSVer = OSVersion.Unknown;
                            break;
                    }
                    break;

                // The NT family is told apart by the major number, then by the minor number for 5,
                // 6 and 10.
                case PlatformID.Win32NT:
                    switch (OS.Version.Major)
                    {
                        case 3:
                            OSVer = OSVersion.WindowsNT351;
                            break;
                        case 4:
                            OSVer = OSVersion.WindowsNT4;
                            break;
                        case 5:
                            switch (OS.Version.Minor)
                            {
                                case 0:
                                    OSVer = OSVersion.Windows2K;
                                    break;
                                case 1:
                                    OSVer = OSVersion.WindowsXP;
                                    break;
                                case 2:
                                    OSVer = OSVersion.Windows2K3;
                                    break;
                                default:
                                    OSVer = OSVersion.Unknown;
                                    break;

                            }
                            break;

                        case 6:
                            switch (OS.Version.Minor)
                            {
                                case 0:
                                    OSVer = OSVersion.Vista;
                                    break;
                                case 1:
                                    OSVer = OSVersion.Windows7;
                                    break;
								case 2:
									OSVer = OSVersion.Windows8;
									break;
                                case 3:
                                    OSVer = OSVersion.Windows2008Server;
                                    break;
                                default:
                                    OSVer = OSVersion.Unknown;
                                    break;
                            }
                            break;
                        case 10:
                            switch (OS.Version.Minor)
                            {
                                case 0:
                                    OSVer = OSVersion.Windows10;
                                    break;
                                default:
                                    OSVer = OSVersion.Unknown;
                                    break;
                            }
                         break;

                        default:
                            OSVer = OSVersion.Unknown;
                            break;
                    }
                    break;
                default:
                    OSVer = OSVersion.Unknown;
                    break;
            }
            return OSVer;
        }

        /// <summary>
        /// Keeps a path that contains spaces together as one argument when it is placed on a
        /// command line.
        /// </summary>
        private String QuotePath(String path)
        {
            return '\"' + path + '\"';
        }

        /// <summary>
        /// Puts a timestamp in front of the message, shows it first when prompt is true, and then
        /// appends it to the setup log. If the log cannot be opened or written, the message is
        /// shown in a box instead, so a prompted message can then appear twice.
        /// </summary>
        private void Log(String message, Boolean prompt)
        {
            message = DateTime.Now.ToString() + ": " + message;
            if (prompt)
            {
                MessageBox.Show(message, MESSAGE_BOX_TITLE, MessageBoxButtons.OK);                
            }
            StreamWriter logFile;
            try
            {
                // Opened in append mode, so entries from earlier runs are kept.
                logFile = new StreamWriter(Context.Parameters["setupdir"] + LOG_FILE, true);
                logFile.WriteLine(message);
                logFile.Close();
            }
            catch
            {
                MessageBox.Show(message, MESSAGE_BOX_TITLE, MessageBoxButtons.OK);                
            }            
        }

        /// <summary>
        /// Writes, and overwrites, a component-manager answer file with a [Components] section of
        /// on/off switches. StartSysOcMgr hands this file to SysOcMgr through /u:, so this method
        /// has to run first.
        /// </summary>
        private void CreateIISAnswerFile()
        {
            using (StreamWriter outputFile = new StreamWriter(Context.Parameters["setupdir"] + "SetupIIS.Bat"))
            {               
                outputFile.WriteLine("[SetupMgr]");
                outputFile.WriteLine("");
                outputFile.WriteLine("[Components]");
                outputFile.WriteLine("    aspnet=on");
                outputFile.WriteLine("    complusnetwork=on");
                outputFile.WriteLine("    dtcnetwork=on");
                outputFile.WriteLine("    bitsserverextensionisapi=on");
                outputFile.WriteLine("    iis_common=on");
                outputFile.WriteLine("    iis_ftp=off");
                outputFile.WriteLine("    fp_extensions=on");
                outputFile.WriteLine("    iis_inetmer=on");
                outputFile.WriteLine("    iis_nntp=off");
                outputFile.WriteLine("    iis_smtp=off");
                outputFile.WriteLine("    iis_asp=off");
                outputFile.WriteLine("    iis_internetdataconnector=off");
                outputFile.WriteLine("    sakit_web=off");
                outputFile.WriteLine("    tswebclient=off");
                outputFile.WriteLine("    iis_serversideincludes=off");
                outputFile.WriteLine("    iis_webdav=off");
                outputFile.WriteLine("    iis_www=on");
                outputFile.WriteLine("    appsrv_console=off");
                outputFile.WriteLine("    inetprint=off");
                outputFile.Close();
            }
        }

        /// <summary>
        /// Runs the Windows component manager quietly (/q) against sysoc.inf and the answer file.
        /// The inf path comes from removing "system32" from the system directory, so
        /// "C:\Windows\system32" becomes "C:\Windows\" and then "C:\Windows\inf\sysoc.inf".
        /// </summary>
        private void StartSysOcMgr()
        {
            try
            {
                RunCommandLineTask(Environment.SystemDirectory + "\\SysOcMgr.exe",
                                        " /i:" + QuotePath(Environment.SystemDirectory.Replace("system32", "")
                                                + "inf\\sysoc.inf")
                                        + " /u:" + QuotePath(Context.Parameters["setupdir"] + "SetupIIS.Bat")
                                        + " /q"
                    );
            }
            catch (Exception e)
            {
                // The failure is recorded and shown, and the exception is not rethrown, so
                // BeforeInstall carries on.
                errorMessage += "Windows Component Manager error!";
                Log(e.Message, true);
            }
        }

        /// <summary>
        /// CACLS options: /e edits the existing ACL, /t recurses into the tree, and /p with :F sets
        /// full control for the identity. Each identity has its own try, so a start failure for one
        /// still lets the others run. Any failure is only logged, without a prompt.
        /// </summary>
        private void GrantDirectoryPermissions(String dirName)
        {
            String[] identities = new String[] { "NETWORK SERVICE", "ASPNET", "IIS_WPG" };
            foreach (String identity in identities)
            {
                try
                {
                    RunCommandLineTask("CACLS",
                        " \"" + dirName + "\" /e /t /p \"" + identity + "\":F");
                }
                catch (Exception e)
                {
                    Log("Grant permissions error -> " + identity + " for " + dirName + ": " + e.Message, false);
                }
            }
        }

        /// <summary>
        /// icacls options: /t recurses, /c continues past files it cannot change, and /grant with
        /// :F adds full control. These are the identities that IIS 7 style worker processes use.
        /// </summary>
        private void GrantDirectoryPermissionsIIS7(String dirName)
        {
            String[] identities = new String[] { "NETWORK SERVICE", "IIS_IUSRS" };
            foreach (String identity in identities)
            {
                try
                {
                    RunCommandLineTask("icacls",
                        " \"" + dirName + "\" /t /c /grant \"" + identity + "\":F");
                }
                catch (Exception e)
                {
                    Log("IIS 7 grant permissions error -> " + identity + " for " + dirName + ": "
                        + e.Message, false);
                }
            }
        }

        /// <summary>
        /// Uses the root of the system drive, for example "C:\" gives "C:\inetpub\wwwroot\...".
        /// Install, AfterInstall and RemoveWebContent all call this, so they always work on the
        /// same folder.
        /// </summary>
        private String GetWebDir()
        { 
           return Path.GetPathRoot(Environment.SystemDirectory) + "inetpub\\wwwroot\\Telbebex eCommercePro";
        }

        /// <summary>
        /// Adds the site with its fixed name, id, bindings and folder, then points the site's root
        /// application at the named pool. BeforeInstall creates the pool before it calls this.
        /// </summary>
        private void CreateWebSite(String physicalPath)
        {
            RunCommandLineTask(Environment.SystemDirectory + "\\inetsrv\\appcmd.exe", 
                "add site /name:" + CustomActions.WEBSITE_NAME + " /id:" + CustomActions.WEBSITE_ID + " /bindings:\"" + webSiteBindings + "\" /physicalPath:\"" + physicalPath + "\"",                
                ProcessWindowStyle.Hidden);
            RunCommandLineTask(Environment.SystemDirectory + "\\inetsrv\\appcmd.exe",
                "set app \"" + CustomActions.WEBSITE_NAME + "/\" /applicationPool:" + CustomActions.APP_POOL_NAME,
                ProcessWindowStyle.Hidden);
        }

        /// <summary>
        /// Creates an Integrated-pipeline pool on the v4.0 runtime, then sets its identity to
        /// NetworkService. This matches the "NETWORK SERVICE" grants made in AfterInstall.
        /// </summary>
        private void CreateAppPool()
        {
            RunCommandLineTask(Environment.SystemDirectory + "\\inetsrv\\appcmd.exe", 
                "add apppool /name:" + CustomActions.APP_POOL_NAME + " /managedRuntimeVersion:\"" + "v4.0" + "\" /managedPipelineMode:Integrated", 
                ProcessWindowStyle.Hidden);
            RunCommandLineTask(Environment.SystemDirectory + "\\inetsrv\\appcmd.exe",
                "set config /section:applicationPools /[name='" + CustomActions.APP_POOL_NAME + "'].processModel.identityType:NetworkService", 
                ProcessWindowStyle.Hidden);
        }

        /// <summary>
        /// Removes the pool and then the site by their fixed names. Failures inside appcmd are not
        /// turned into exceptions here.
        /// </summary>
        private void DeleteAssignedWebObjects()
        {            
            RunCommandLineTask(Environment.SystemDirectory + "\\inetsrv\\appcmd.exe", 
                "delete apppool /apppool.name:" + CustomActions.APP_POOL_NAME, 
                ProcessWindowStyle.Hidden);
            RunCommandLineTask(Environment.SystemDirectory + "\\inetsrv\\appcmd.exe", 
                "delete site " + CustomActions.WEBSITE_NAME, 
                ProcessWindowStyle.Hidden);
        }

        /// <summary>
        /// Deletes every top-level file and every subfolder except those whose lower-cased full
        /// path contains "\content" or "\config". This keeps uploaded and configured data across an
        /// uninstall; for example "...\Content" and "...\Config" stay and "...\bin" is removed. One
        /// try covers the whole loop, so the first failure stops the rest and is only logged.
        /// </summary>
        private void RemoveWebContent()
        {
            try
            {
                String webDir = GetWebDir();
                if (Directory.Exists(webDir)) 
                { 
                    String[] subDirectories = Directory.GetDirectories(webDir);
                    String subDir;
                    foreach (String subDirectory in subDirectories)
                    {
                        subDir = subDirectory.ToLower();
                        if (!subDir.Contains("\\content") && !subDir.Contains("\\config"))
                        {
                            Directory.Delete(subDirectory, true);
                        }
                    };
                    String[] files = Directory.GetFiles(webDir);
                    foreach (String file in files)
                    {
                        File.Delete(file);
                    };
                }               
            }
            catch (Exception e)
            {
                Log(e.Message, false);
            }
        }

        /// <summary>
        /// Undoes the hosting setup for the detected version (batch file for Windows2K3, appcmd for
        /// the rest), then removes content. An exception from starting those tools is not caught
        /// here, so it ends the method before RemoveWebContent runs.
        /// </summary>
        private void UninstallHelper()
        { 
            var os_ver = GetOSVersion();
            switch (os_ver)
            { 
                case OSVersion.Windows2K3:                                                                                
                    RunCommandLineTask(Context.Parameters["setupdir"] + "Uninstall_WebSiteOnIIS6.bat", "");                    
                    break;
                default:
                    DeleteAssignedWebObjects();                                                        
                    break;
            }
            RemoveWebContent();
        }

        /// <summary>
        /// Runs aspnet_regiis -i from the directory of the runtime this installer is running on. A
        /// failure is shown to the user but does not stop installation.
        /// </summary>
        private void RegisterASP_NET_in_IIS()
        {
            try
            {
                RunCommandLineTask(RuntimeEnvironment.GetRuntimeDirectory() + "aspnet_regiis.exe", " -i", ProcessWindowStyle.Hidden);
            }
            catch (Exception e)
            {            
                Log("ASP.NET registration in IIS failed! " + e.Message, true);
            }
        }


        /// <summary>
        /// Removes the site and content before the base Installer does its own uninstall work.
        /// </summary>
        public override void Uninstall(IDictionary savedState)
        {
            UninstallHelper();
            base.Uninstall(savedState);
        }
    
        /// <summary>
        /// Rollback runs the same cleanup as Uninstall, so a failed install also removes any pool,
        /// site and content that were already created.
        /// </summary>
        public override void Rollback(IDictionary savedState)
        {
            UninstallHelper();
            base.Rollback(savedState);
        }
    
        /// <summary>
        /// Throwing here aborts the install; the user is told first through a prompted log entry.
        /// Enabling IIS sits in its own try, so if it fails the error is logged and the site setup
        /// is still attempted.
        /// </summary>
        public void CustomActions_BeforeInstall(object sender, InstallEventArgs e)
        {
            OSVersion os_ver = GetOSVersion();

            if ((Byte)os_ver < (Byte)OSVersion.Windows2K3)
            {
                Log("Not supported operating system!", true);
                throw new PlatformNotSupportedException("Not supported operating system!");
            }

            try
            {
                switch (os_ver)
                {
                    case OSVersion.Windows2K3:
                        {
                            // Registry.GetValue gives null both when the key is absent and, with
                            // this default, when the value is absent. Either case is taken to mean
                            // IIS still needs installing.
                            Object val = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\W3SVC\\Parameters", "MajorVersion", null);
                            if (val == null)
                            {
                                CreateIISAnswerFile();
                                StartSysOcMgr();                                                                                       
                            }
                        }
                        break;
                    default:
                        {                            
                            IISInstall();
                        }
                        break;
                }
            }
            catch (Exception exc)
            {
                errorMessage += "IIS installation failed ...\\n";
                Log(exc.Message + " => IIS installation failed!", true);
            }

            // Vista and every later value (11 and up) use appcmd. Only Windows2K3 reaches the else
            // branch, because lower values were rejected above.
            if (Convert.ToInt32(os_ver) >= Convert.ToInt32(OSVersion.Vista))
            {                
                RegisterASP_NET_in_IIS();
                String webDir = GetWebDir();
                if (!Directory.Exists(webDir))
                {
                    Directory.CreateDirectory(webDir);
                }

                try
                {
                    // A pool failure is shown to the user; a site failure further down is only
                    // logged.
                    CreateAppPool();
                }
                catch (Exception ex)
                {
                    Log(" Creating application pool failed! " + ex.Message, true);
                }

                try
                {                    
                    CreateWebSite(webDir);
                }
                catch (Exception ex)
                {
                    Log(" Creating website failed! " + ex.Message, false);
                }
            }
            else
            {
                try
                {
                    // On the Windows2K3 path the virtual directory comes from a batch file shipped
                    // in the setup folder, and ASP.NET is registered afterwards.
                    RunCommandLineTask(Context.Parameters["setupdir"] + "Install_VirtDirOnIIS6.bat", "");
                }
                catch (Exception exc)
                {
                    Log("Creating virtual directory on IIS 6 failed! " + exc.Message, true);                    
                }
                RegisterASP_NET_in_IIS();
            }
        }

        /// <summary>
        /// Ensures the web folder exists, copies the packaged content over it, then grants write
        /// access on Config and Content\Gallery. icacls is used for the five listed values;
        /// Windows10, Windows2K3 and the rest fall to CACLS. The copy is not in a try, so its
        /// exceptions leave this handler.
        /// </summary>
        public void CustomActions_AfterInstall(object sender, InstallEventArgs e)
        {
            String webDir = GetWebDir();
            if (!Directory.Exists(webDir))
            {
               Directory.CreateDirectory(webDir);
            }
            // Overwrites existing files of the same name, but leaves the other files in the target
            // folder in place.
            CopyDirectoryContent.StartCopy(Context.Parameters["setupdir"] + "Web Content", webDir);

            var os_ver = GetOSVersion();
            switch (os_ver)
            {
                case OSVersion.Vista:
                case OSVersion.Windows2008Server:
                case OSVersion.Windows7:
                case OSVersion.Windows8:
                case OSVersion.Windows2012Server:
                    GrantDirectoryPermissionsIIS7(webDir + "\\Config");
                    GrantDirectoryPermissionsIIS7(webDir + "\\Content\\Gallery");
                    break;
                default:
                    GrantDirectoryPermissions(webDir + "\\Config");
                    GrantDirectoryPermissions(webDir + "\\Content\\Gallery");
                    break;
            }
        }

        /// <summary>
        /// Copies a whole directory tree into another one.
        /// </summary>
        internal class CopyDirectoryContent
        {
            public static void StartCopy(String sourceDirectory, String targetDirectory)
            {
                DirectoryInfo diSource = new DirectoryInfo(sourceDirectory);
                DirectoryInfo diTarget = new DirectoryInfo(targetDirectory);

                CopyAll(diSource, diTarget);
            }
            
            /// <summary>
            /// Depth-first: it copies the files of the current folder, then recurses into each
            /// subfolder. CreateSubdirectory does not fail if the folder already exists, so a
            /// repeated copy merges into what is there. A missing source folder throws when its
            /// files are listed.
            /// </summary>
            public static void CopyAll(DirectoryInfo source, DirectoryInfo target)
            {            
                if (!Directory.Exists(target.FullName))
                {
                    Directory.CreateDirectory(target.FullName);
                }

                foreach (FileInfo fi in source.GetFiles())
                {
                    Console.WriteLine(@"Copying {0}\{1}", target.FullName, fi.Name);
                    fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
                }

                foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    DirectoryInfo nextTargetSubDir = target.CreateSubdirectory(diSourceSubDir.Name);
                    CopyAll(diSourceSubDir, nextTargetSubDir);
                }
            }
        }
    }
}
