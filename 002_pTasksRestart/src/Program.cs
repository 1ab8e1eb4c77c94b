/*
 * Waits about four seconds, then starts pTasks.exe from this executable's folder and exits.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;

namespace pTasks.Restart
{
    static class Program
    {
        [MTAThreadAttribute]
        static void Main()
        {
            DateTime start = DateTime.Now;
            do
            {
                TimeSpan elapsed = DateTime.Now.Subtract(start);
                // Seconds is the whole-second part of the span, so 4.3 seconds gives 4 and ends
                // the polling loop, which never sleeps.
                if (elapsed.Seconds >= 4)
                {
                    break;
                }
            } while (true);

            ProcessStartInfo psInfo = new ProcessStartInfo
                                          {
                                              FileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\pTasks.exe",
                                              UseShellExecute = false
                                          };

            // The started process is not awaited, so this program ends right after launching it.
            Process.Start(psInfo);
        }
    }
}
