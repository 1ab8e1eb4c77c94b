/*
 * Brings stored settings up to the running version at start-up. An older stored version shows
 * notices, resets two notification fields and saves. Settings loaded from a file then have
 * DisableNotificationsForAweek cleared, and are replaced by defaults when their version is below
 * the forced-clear threshold.
 */
using System;
using pTasks;

public static class SettingsMigrator
{
    public static void Migrate()
    {
        // Update0598 saves, which stamps the current version, so the loaded version is kept here.
        double loadedVersion = State.Settings.SettingsVersion;
        // Equal versions end here and nothing below runs. A stored version newer than the running
        // one skips Update0598 but still reaches the later steps.
        if (State.Version == State.Settings.SettingsVersion)
            return;
        else if (State.Version > State.Settings.SettingsVersion)
            Update0598();

        // Settings not read from a file skip the remaining steps.
        if (State.Settings.SettingsWereLoadedFromFile == false) return;

        UpdatesSinceLastSettingsWereSaved(loadedVersion);

    }

    private static void UpdatesSinceLastSettingsWereSaved(double loadedVersion)
    {
        State.Settings.DisableNotificationsForAweek = false;

        // For example, a stored version of 2 with a threshold of 2.5 replaces all settings with
        // defaults and saves them.
        if (loadedVersion < State.VersionForceSettingsClear)
            Update0735();
    }

    private static void Update0598()
    {
        MessageBoxes.ShowMessageBox(StringTable.GetString(843171951),
            StringTable.GetString(843171979), StringTable.GetString(843172059));

        MessageBoxes.ShowMessageBox(StringTable.GetString(843172073),
            StringTable.GetString(843172085), StringTable.GetString(843172059));

        State.Settings.SuppressNotifications = false;
        State.Settings.LastUpdateNotify = new DateTime(1999, 1, 1);

        Settings.SaveSettings();

    }

    private static void Update0735()
    {
        MessageBoxes.ShowMessageBox(StringTable.GetString(843173772),
            StringTable.GetString(843173785), StringTable.GetString(843172059));

        State.Settings = new Settings();
        Settings.SaveSettings();

    }

}
