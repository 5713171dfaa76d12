/*
 * Appends timestamped, dash-framed entries to a text log file through two static methods that
 * share a path and a size limit held in static fields. LogMessage writes a plain message, while
 * LogError writes an exception's message, inner message and stack trace, and restarts the file
 * first when it is too large. Any exception thrown while writing is caught and discarded.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;



public class ErrorReport
{
/// <summary>
/// Threshold in bytes, checked only by LogError, so LogMessage appends without bound.
/// </summary>
private static int maxSizeLogFile =500000;
/// <summary>
/// Relative, so it resolves against the process's current directory; a missing Errors directory
/// makes every write fail silently.
/// </summary>
private static string logFilePath = @"..\Errors\Error.log";
public static int MaxSizeLogFile
{
    get { return ErrorReport.maxSizeLogFile; }
    set { maxSizeLogFile = value;}
}
public static string LogFilePath
{
    get { return ErrorReport.logFilePath; }
    set { logFilePath = value; }
}

    public static  void LogMessage(string message)
    {
         
        FileStream fs = null;
        StreamWriter sw = null;
        try
        {
            fs = new FileStream(logFilePath, FileMode.Append);
            sw = new StreamWriter(fs);
            sw.WriteLine("--------------------------  " + DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss") + " ----------------------");
            sw.WriteLine("WebLog: ");
            sw.WriteLine(message); 
            sw.WriteLine("---------------------------------------------------------------------------------------");
            // Closing the writer flushes its buffered text; the finally block covers paths that
            // fail before here.
            sw.Close();
            fs.Close();
        }
        catch
        {
        }
        finally
        {
            if (sw != null)
            { sw.Dispose(); }
            if (fs != null)
            {
                fs.Dispose();
            }
        }
    }

    public static void LogError(Exception ex)
    {
        FileStream fs = null;
        StreamWriter sw = null;
        try
        {
            fs = new FileStream(logFilePath, FileMode.Append);
            // With the default 500000, a 500001-byte file is emptied and restarted, not rotated.
            if(fs.Length > maxSizeLogFile)
            {
                // The handle is released before reopening because Create truncates the same file.
                fs.Dispose();
                fs = new FileStream(logFilePath, FileMode.Create);
            }
            sw = new StreamWriter(fs);
            sw.WriteLine("--------------------------  " + DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss") + " ----------------------");
            sw.WriteLine("WebLog: ");
            sw.WriteLine("");
            sw.WriteLine("Exception: " + ex.Message+System.Environment.NewLine);
            // Only one level of inner exception is written.
            if (ex.InnerException != null)
            {
                sw.WriteLine("InnerException: " + ex.InnerException.Message + System.Environment.NewLine);
            }
            sw.WriteLine("Stack: " + ex.StackTrace + System.Environment.NewLine);
            sw.WriteLine("---------------------------------------------------------------------------------------");
            sw.Close();
            fs.Close();
        }
        catch
        {
        }
        finally
        {
            if (sw != null)
            { sw.Dispose(); }
            if (fs != null)
            {
                fs.Dispose();
            }
        }
    }
}
