/*
 * Checks the settings life cycle: saving and reloading through the settings file, copying with
 * DeepClone, and SettingsMigrator.Migrate on a first start, on an old version and on a newer one.
 * Migrate shows modal notices, so each migration test queues one press of NoticeButton per
 * expected notice with Answer.Next before calling it.
 */
using System.IO;
using pTasks;
using Xunit;

public class SettingsTests
{
    /// <summary>
    /// Text of the notices' button, looked up once from the string table.
    /// </summary>
    static readonly string NoticeButton = StringTable.GetString(843172059);

    [Fact]
    public void SavedSettingsLoadBackAndWithoutAFileTheDefaultsApply()
    {
        // Fresh.Start deleted the settings file, so loading finds none and keeps the defaults.
        Fresh.Start();
        Settings.LoadSettings();
        Assert.False(State.Settings.SettingsWereLoadedFromFile);
        Assert.Equal(55, State.Settings.ListHeight);

        State.Settings.ListHeight = 77;
        State.Settings.HiddenOutlook.Add("Home");
        Settings.SaveSettings();
        Settings.LoadSettings();

        Assert.True(State.Settings.SettingsWereLoadedFromFile);
        Assert.Equal(77, State.Settings.ListHeight);
        Assert.Equal(new[] { "Home" }, State.Settings.HiddenOutlook);
        // Saving stamps the settings with the running program's version.
        Assert.Equal(State.Version, State.Settings.SettingsVersion);
    }

    [Fact]
    public void AClonedSettingsKeepsItsOwnValues()
    {
        Settings original = new Settings();
        Settings clone = original.DeepClone();
        clone.ListHeight = 10;
        clone.ShowAll = true;
        Assert.Equal(55, original.ListHeight);
        Assert.False(original.ShowAll);
    }

    [Fact]
    public void AFirstStartShowsTwoNoticesAndSavesTheSettings()
    {
        Fresh.Start();
        Answer.Next(Answer.Press(NoticeButton), Answer.Press(NoticeButton));

        SettingsMigrator.Migrate();

        Assert.True(File.Exists(Fresh.SettingsFile));
        Settings.LoadSettings();
        Assert.Equal(State.Version, State.Settings.SettingsVersion);
    }

    [Fact]
    public void SettingsOlderThan0714AreReplacedByTheDefaults()
    {
        Fresh.Start();
        State.Settings.ListHeight = 77;
        // Version 0.5 with the loaded-from-file flag set takes the old-settings path: three
        // notices, then the values reset both in memory and in the file.
        State.Settings.SettingsVersion = 0.5;
        State.Settings.SettingsWereLoadedFromFile = true;
        Answer.Next(Answer.Press(NoticeButton), Answer.Press(NoticeButton), Answer.Press(NoticeButton));

        SettingsMigrator.Migrate();

        Assert.Equal(55, State.Settings.ListHeight);
        Settings.LoadSettings();
        Assert.Equal(55, State.Settings.ListHeight);
    }

    [Fact]
    public void NewerSettingsKeepTheirValuesAndLoseTheWeekPause()
    {
        Fresh.Start();
        State.Settings.ListHeight = 77;
        State.Settings.DisableNotificationsForAweek = true;
        State.Settings.SettingsVersion = 0.75;
        State.Settings.SettingsWereLoadedFromFile = true;
        Answer.Next(Answer.Press(NoticeButton), Answer.Press(NoticeButton));

        SettingsMigrator.Migrate();

        Assert.Equal(77, State.Settings.ListHeight);
        Assert.False(State.Settings.DisableNotificationsForAweek);

        // No answers are queued for this call, so it must show no notice, and the pause set again
        // now stays set.
        State.Settings.DisableNotificationsForAweek = true;
        SettingsMigrator.Migrate();
        Assert.True(State.Settings.DisableNotificationsForAweek);
    }
}
