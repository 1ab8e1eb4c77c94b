/*
 * Checks a web server for newer versions and notices. CheckForUpdates downloads an update file on
 * a new thread and reads it line by line. StartBackgroundUpdateCheck separately tests whether a
 * fixed URL answers. Each update line is split on a separator string, and one word of it marks the
 * line as either a message for one exact version or a version announcement. A newer version can
 * lead to downloading and starting an installer and then exiting, or to recording when the user
 * was last asked. The timing and opt-out values live in State.Settings.
 */
using ValtaTia.ManilaDotNetSDK;
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Threading;

public static class UpdateChecker
{
	public static readonly string VersionUrl = StringTable.GetString(843174635);
	public static readonly string UpdateFilePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + StringTable.GetString(843174167);
	public static string UpdateFileUrl = StringTable.GetString(843174177);


	public static void CheckForUpdates(bool force)
	{
		// A forced call runs even when the UpdateChecks setting is off.
		if (!force && !pTasks.State.Settings.UpdateChecks) { return; }
		Thread thread = new System.Threading.Thread(new ThreadStart(ProcessUpdateInfo));
        thread.Start();
    }

	public static void StartBackgroundUpdateCheck()
	{
		if (!pTasks.State.Settings.UpdateChecks) { return; }
		// Once SuppressNotifications has been set to true, later starts skip the background check
		// entirely.
		if (pTasks.State.Settings.SuppressNotifications) { return; }
		Thread thread = new System.Threading.Thread(new ThreadStart(RunVersionCheck));
		thread.Start();
	}

	public static void RunVersionCheck()
	{
		// Stores true when the URL answered and its whole body was read, and false on any failure.
		pTasks.State.Settings.SuppressNotifications = CheckUrlReachable(VersionUrl);
	}

    public static void ProcessUpdateInfo()
    {
        if (File.Exists(UpdateFilePath)) { File.Delete(UpdateFilePath); }

        if (DownloadFile(UpdateFileUrl, UpdateFilePath))
        {
            if (!File.Exists(UpdateFilePath)) { return; }
            StreamReader reader = File.OpenText(UpdateFilePath);

            string line;
            while ((line = reader.ReadLine()) != null)
            {
                // Lines with fewer than two words are ignored.
                if (StringSplitHelper.CountWords(line, StringTable.GetString(843170478)) >= 2)
                {
                    if (StringSplitHelper.GetWord(line, 1, StringTable.GetString(843170478)) == StringTable.GetString(843174692)) { HandleMessageLine(line); }
					if (StringSplitHelper.GetWord(line, 1, StringTable.GetString(843170478)) == StringTable.GetString(843174711)) { HandleVersionLine(line); }
                }
            }
            reader.Close();
            File.Delete(UpdateFilePath);
        }
    }

    private static void HandleVersionLine(string line)
    {
        if (pTasks.State.Settings.DisableNotificationsForAweek)
        {
            DateTime now = DateTime.Now;
            TimeSpan elapsed = now.Subtract(pTasks.State.Settings.LastUpdateNotify);

            // With the one-week opt-out on, announcements are skipped until at least 7 whole days
            // have passed since LastUpdateNotify. For example, 6 days 23 hours gives Days = 6 and
            // returns here.
            if (elapsed.Days < 7) { return; }
        }

		// The version is parsed with a fixed CultureInfo, so the decimal separator does not depend
		// on the device's regional settings. A malformed number throws FormatException.
		double version = double.Parse(StringSplitHelper.GetWord(line, 2, StringTable.GetString(843170478)), new CultureInfo(StringTable.GetString(843174726)));
        string downloadUrl = StringSplitHelper.GetWord(line, 4, StringTable.GetString(843170478));
		bool canDownload = StringSplitHelper.GetWord(line, 3, StringTable.GetString(843170478)) == StringTable.GetString(843174746);

        if (version > pTasks.State.Version)
        {
            const int minDaysBetweenNotices = 1;

            // Days counts whole days, so > 1 needs at least two. For example, 1 day 23 hours gives
            // 1, and no notice is shown.
            if (DateTime.Now.Subtract(pTasks.State.Settings.LastUpdateNotify).Days > minDaysBetweenNotices)
            {
                if (canDownload)
                {
                    ManilaMessageBoxHelper.Result result = MessageBoxes.ShowMessageBox(StringTable.GetString(843174738), StringTable.GetString(843174777) + version + StringTable.GetString(843174794), StringTable.GetString(843172922), StringTable.GetString(843173312));

                    // On Yes, the installer is downloaded into PathDirectory and started, and the
                    // application exits. A failed download shows an error instead.
                    if (result == ManilaMessageBoxHelper.Result.Button1)
                    {
                        if (DownloadFile(downloadUrl, pTasks.State.PathDirectory + StringTable.GetString(843174838)))
                        {
							ProcessStartInfo info = new ProcessStartInfo();
							info.FileName = pTasks.State.PathDirectory + StringTable.GetString(843174838);
							Process.Start(info);

							pTasks.State.frmMain.ExitApplication();
                        }
                        else { MessageBoxes.ShowMessageBox(StringTable.GetString(843174848), StringTable.GetString(843174894), StringTable.GetString(843172059)); }
                    }
                    else if (result == ManilaMessageBoxHelper.Result.Button2)
                    {
                        // Declining records the time, so the next offer waits at least two days.
                        // It then asks whether to silence offers for a week.
                        pTasks.State.Settings.LastUpdateNotify = DateTime.Now;

                        if (MessageBoxes.ShowMessageBox(StringTable.GetString(843174495), StringTable.GetString(843174499), StringTable.GetString(843172922), StringTable.GetString(843173312)) == ManilaMessageBoxHelper.Result.Button1)
                        {
                            pTasks.State.Settings.DisableNotificationsForAweek = true;
                        }
                    }
                }
                else
                {
                    // When no download is offered, the notice is still timestamped, so it repeats
                    // no sooner than the two-day gap.
                    pTasks.State.Settings.LastUpdateNotify = DateTime.Now;
                    MessageBoxes.ShowMessageBox(StringTable.GetString(843174738), StringTable.GetString(843174777) + version + StringTable.GetString(843174588), StringTable.GetString(843172059));
                }

                // Saves the settings after any notice, whichever branch was taken.
                pTasks.Settings.SaveSettings();
            }
        }
    }

	private static void HandleMessageLine(string line)
	{
		double version = double.Parse(StringSplitHelper.GetWord(line, 2, StringTable.GetString(843170478)), new CultureInfo(StringTable.GetString(843174726)));
		// The prefix is a StringTable text, the version word as written and one separator.
		// Removing it leaves the rest of the line as the message text.
		string prefix = StringTable.GetString(843174597) + StringSplitHelper.GetWord(line, 2, StringTable.GetString(843170478)) + StringTable.GetString(843170478);
		string message = line.Replace(prefix, string.Empty);

		// The message is shown only when the line's version equals the running version exactly.
		if (version == pTasks.State.Version) { MessageBoxes.ShowMessageBox(StringTable.GetString(843174738), message, StringTable.GetString(843172059)); }
	}

	public static bool DownloadFile(string url, string path)
    {
        bool success;
        HttpWebRequest request = null;
        WebResponse response = null;
        Stream stream = null;
        FileStream file = null;

        try
        {
            request = (HttpWebRequest)WebRequest.Create(url);
			request.Method = StringTable.GetString(843174609);
            // Timeout is in milliseconds, so 100000 allows 100 seconds for the response.
            request.Timeout = 100000;
            response = request.GetResponse();
            stream = response.GetResponseStream();
			// FileMode.Create truncates any existing file at path.
			file = File.Open(path, FileMode.Create, FileAccess.Write, FileShare.None);

            int bufferSize = 10240;
            byte[] buffer = new byte[bufferSize];
            int read;
            while ((read = stream.Read(buffer, 0, bufferSize)) > 0)
            {
                file.Write(buffer, 0, read);
            }
            success = true;
        }
        catch (Exception) { success = false; }
        finally { if (stream != null) { stream.Close(); } if (response != null) { response.Close(); } if (file != null) { file.Close(); } }
        // Any exception, from the request through the last write, yields false and removes
        // whatever file is at path, so no partial download is left behind.
        if (!success) { if (File.Exists(path)) { File.Delete(path); } }
        return success;
    }

    public static bool CheckUrlReachable(string url)
    {
        bool success;
        HttpWebRequest request = null;
        WebResponse response = null;
        Stream stream = null;
        try
        {
            request = (HttpWebRequest)WebRequest.Create(url);
			request.Method = StringTable.GetString(843174609);
			request.Timeout = 100000;
            response = request.GetResponse();
            stream = response.GetResponseStream();
            int bufferSize = 10240;
            byte[] buffer = new byte[bufferSize];
            int read;
            // The body is read to the end and discarded. Only a complete read counts as reachable.
            while ((read = stream.Read(buffer, 0, bufferSize)) > 0) { }
            success = true;
        }
        catch (Exception) { success = false; }
        finally { if (stream != null) { stream.Close(); } if (response != null) { response.Close(); } }
        return success;
    }
}
