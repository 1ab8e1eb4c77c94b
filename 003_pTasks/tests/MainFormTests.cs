using System.Linq;
using System.Windows.Forms;
using ValtaTia.ManilaDotNetSDK;
using pTasks;
using Xunit;

public class MainFormTests
{
    static TaskListForm3 Open()
    {
        State.frmMain = new TaskListForm3();
        State.frmMain.RefreshTasks();
        return State.frmMain;
    }

    [Fact]
    public void QuickEntryStoresANewTaskInTheChosenCategory()
    {
        Fresh.Start();
        TaskListForm3 form = Open();
        ManilaButton add = Private.Get<ManilaButton>(form, "ButtonAdd");

        Private.Click(add);
        Assert.Empty(State.Tasks);

        form.TaskEntryBox.Text = "Buy milk";
        Private.Click(add);
        form.SetCategory("Home");
        form.TaskEntryBox.Text = "Dig";
        Private.Click(add);

        Assert.Equal(string.Empty, form.TaskEntryBox.Text);
        Assert.Equal(new[] { "Buy milk:", "Dig:Home" }, Fresh.Stored().Select(t => t.Subject + ":" + t.Categories));
        Assert.Equal(2, form.Controls.OfType<KListControl>().Single().Count - 3);
    }

    [Fact]
    public void HideShowsOnlyTheChosenCategoryAndClearRemovesTheFilter()
    {
        Fresh.Start(Fresh.NewTask("a", "Home"));
        TaskListForm3 form = Open();
        ManilaButton hide = Private.Get<ManilaButton>(form, "ButtonCategoryHidden");
        form.SetCategory("Home");

        Private.Click(hide);
        Settings.LoadSettings();
        Assert.Equal(new[] { "Home" }, State.Settings.ShownOutlook);
        Assert.Equal("Clear", hide.Text);

        Private.Click(hide);
        Settings.LoadSettings();
        Assert.Empty(State.Settings.ShownOutlook);
        Assert.Equal("Hide", hide.Text);
    }

    [Fact]
    public void AFilterChosenFromTheHideMenuIsTheOnlyOneSet()
    {
        Fresh.Start();
        Open();

        SettingsMenuHelper.ApplyMenuSelection(new MenuItem("Dated tasks"), "Filter");

        Settings.LoadSettings();
        Assert.True(State.Settings.ShowDated);
        Assert.False(State.Settings.ShowIncomplete);
        Assert.False(State.Settings.ShowAll);
    }

    [Fact]
    public void ACategoryTypedInThePickerComesBackOnTheCategoryButton()
    {
        Fresh.Start(Fresh.NewTask("a", "Home"));
        TaskListForm3 form = Open();
        Answer.Next(f =>
        {
            ((CategoryPickerForm3)f).searchBox.Text = "Garden";
            Answer.Press("Done")(f);
        });

        Private.Click(Private.Get<ManilaButton>(form, "ButtonCategory"));

        Assert.Equal("Garden", form.GetCategory());
    }
}
