/*
 * Builds settings-screen rows from the settings tree and drives them as a user would: reading
 * their defaults, changing them, tapping and rendering them, then checking what reaches
 * State.Settings and the saved file. Each test starts from Fresh.Start and empties the shared
 * static Rows list, which the row factory appends to, so rows from an earlier test never take
 * part. The colour picker test works on a form and a row that it builds directly, without the
 * tree.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using pTasks;
using Xunit;

public class SettingsRowsTests
{
    /// <summary>
    /// Shared by every test, and each new row is given the current count as its index, so it must
    /// be cleared before rows are added.
    /// </summary>
    static readonly List<ISettingAccessor> Rows = new List<ISettingAccessor>();

    /// <summary>
    /// Finds the one node of the group whose DisplayText matches (Single throws when there is none
    /// or more than one), builds its row and returns the row it appended to Rows.
    /// </summary>
    static ISettingAccessor Add(string group, string field)
    {
        SettingNode node = State.SettingsTree.entriesByCategory[group].Single(n => n.DisplayText == field);
        PropertyBindingHelper.AddItem(node, Rows.Count, new KListControl(), Rows);
        return Rows.Last();
    }

    [Fact]
    public void EachKindOfSettingGetsItsRowAndTheRowsWriteBackOnSave()
    {
        Fresh.Start();
        Rows.Clear();
        OnOffItem entry = (OnOffItem)Add("General", "AllowTaskEntry");
        CounterItem height = (CounterItem)Add("General", "ListHeight");
        ColorPickerItem separator = (ColorPickerItem)Add("Separators", "ColorSeparator");
        ExclusiveCheckItem2 dated = (ExclusiveCheckItem2)Add("Filter", "ShowDated");

        // Fresh settings give task entry on, a list height of 55, dark grey separators and the
        // dated filter off.
        Assert.Equal(ManilaPanelOnOffItem.Status.On, entry.GetValue());
        Assert.Equal(55.0, height.GetValue());
        Assert.Equal(Color.DarkGray.ToArgb(), separator.GetValue());
        Assert.False(dated.Checked);

        entry.SetValue(ManilaPanelOnOffItem.Status.Off);
        height.SetValue(60);
        separator.SetValue(Color.Red.ToArgb());
        dated.SetValue(true);
        // PersistItems must also save: Fresh.Start deleted the settings file and LoadSettings
        // reloads from it, so the new values come back only if they were written.
        PropertyBindingHelper.PersistItems(Rows);

        Settings.LoadSettings();
        Assert.False(State.Settings.AllowTaskEntry);
        Assert.Equal(60, State.Settings.ListHeight);
        Assert.Equal(Color.Red.ToArgb(), State.Settings.ColorSeparator);
        Assert.True(State.Settings.ShowDated);
    }

    [Fact]
    public void AnExclusiveRowClearsTheOthersOfItsSetAndTheLastOneStaysChecked()
    {
        Fresh.Start();
        Rows.Clear();
        // All rows of the Filter group are built so that the exclusive set is complete, and
        // ShowIncomplete starts as its checked row.
        foreach (SettingNode node in State.SettingsTree.entriesByCategory["Filter"])
            PropertyBindingHelper.AddItem(node, Rows.Count, new KListControl(), Rows);
        ExclusiveCheckItem2 all = Rows.OfType<ExclusiveCheckItem2>().Single(r => r.GetSetting().DisplayText == "ShowAll");
        ExclusiveCheckItem2 active = Rows.OfType<ExclusiveCheckItem2>().Single(r => r.GetSetting().DisplayText == "ShowIncomplete");
        Assert.True(active.Checked);

        // Checking ShowAll and releasing the tap leaves it as the only checked row of the set.
        all.Checked = true;
        ((KListControl.IKListItem)all).OnMouseUp(0, 0, false);
        Assert.Equal(new[] { "ShowAll" }, Rows.OfType<ExclusiveCheckItem2>().Where(r => r.Checked).Select(r => r.GetSetting().DisplayText));

        // Unchecking the last checked row is undone on release, so one row of the set stays
        // checked.
        all.Checked = false;
        ((KListControl.IKListItem)all).OnMouseUp(0, 0, false);
        Assert.True(all.Checked);
    }

    [Fact]
    public void ACounterRowStepsItsValueWithItsTwoButtons()
    {
        Fresh.Start();
        Rows.Clear();
        CounterItem height = (CounterItem)Add("General", "ListHeight");
        KListControl.IKListItem row = height;
        // Tap positions halve off VGA: the first button is hit at 480-140*scale+2 (342 on VGA, 412
        // otherwise) and the second at 480-70*scale+2 (412 or 447).
        double scale = Common.ScreenIsVGA ? 1 : 0.5;
        // The row is drawn once at 480 by 100 before any tap, and the tap positions are measured
        // from that width.
        using (Bitmap image = new Bitmap(480, 100))
            row.Render(Graphics.FromImage(image), new Rectangle(0, 0, 480, 100), false);
        bool scroll = true;

        row.OnMouseDown((int)(480 - 140 * scale) + 2, 12, ref scroll);
        row.OnMouseUp(0, 0, true);
        Assert.Equal(56.0, height.GetValue());
        // A repeat tick that was already due when the button came up steps no further.
        ((System.Threading.TimerCallback)typeof(CounterItem).GetField("tmrCallback", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null))(height);
        Assert.Equal(56.0, height.GetValue());
        row.OnMouseDown((int)(480 - 70 * scale) + 2, 12, ref scroll);
        row.OnMouseUp(0, 0, true);
        row.OnMouseDown((int)(480 - 70 * scale) + 2, 12, ref scroll);
        row.OnMouseUp(0, 0, true);
        // Two taps on the second button step 56 down to 54, and the tap turned list scrolling off
        // through the ref flag.
        Assert.Equal(54.0, height.GetValue());
        Assert.False(scroll);
    }

    [Fact]
    public void TheColourPickerTakesEachChannelFromItsSliderWithinRange()
    {
        // The picker opens at red 10, green 20, blue 30.
        ColorPickerForm picker = new ColorPickerForm(Color.FromArgb(10, 20, 30));
        ManilaTrackBar red = Private.Get<ManilaTrackBar>(picker, "barr");
        ManilaTrackBar blue = Private.Get<ManilaTrackBar>(picker, "barb");

        // A press past the right end of the red slider gives 255, the top of its range, and one at
        // the left end of the blue slider gives 0, while green stays at 20.
        Private.Call(red, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, red.Width * 2, 5, 0));
        Private.Call(blue, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 0, 5, 0));
        Assert.Equal(255, red.Value);
        // Saving builds SelectedColor from the three sliders.
        Private.Call(picker, "saveButton_Click", null, EventArgs.Empty);

        Assert.Equal(Color.FromArgb(255, 20, 0).ToArgb(), picker.SelectedColor.ToArgb());

        // A row made with a colour shows it on its button.
        KListControl.IKListItem row = new ColorPickerItem(Color.Red);
        using (Bitmap image = new Bitmap(480, 100))
        {
            // The pixel at (420, 20) of a 480-wide row is expected to lie on the button, drawn in
            // the row's colour.
            row.Render(Graphics.FromImage(image), new Rectangle(0, 0, 480, 100), false);
            Assert.Equal(Color.Red.ToArgb(), image.GetPixel(420, 20).ToArgb());
        }
    }
}
