/*
 * Exercises the main list form and the selection form through private buttons, menu items and
 * handlers reached by reflection, with Answer queuing replies for the dialogs they open, in order.
 * Each test reseeds the store with Fresh.Start and checks what Fresh.Stored reads back, or, for
 * settings, what Settings.LoadSettings reloads, so the assertions cover what was persisted and not
 * only what the form shows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.WindowsMobile.PocketOutlook;
using ValtaTia.ManilaDotNetSDK;
using pTasks;
using Xunit;

public class MainFormTests
{
    static List<TaskListItem> Rows(KListControl list)
    {
        // Walks list positions 0 to Count - 1 and keeps only task rows, dropping the list's other
        // items.
        return Enumerable.Range(0, list.Count).Select(i => list[i]).OfType<TaskListItem>().ToList();
    }

    static TaskListForm3 Open()
    {
        // The form is stored in State.frmMain before the refresh, so code that reaches the main
        // form through State finds this instance.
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

        // An add with an empty entry box stores nothing.
        Private.Click(add);
        Assert.Empty(State.Tasks);

        form.TaskEntryBox.Text = "Buy milk";
        Private.Click(add);
        form.SetCategory("Home");
        form.TaskEntryBox.Text = "Dig";
        Private.Click(add);

        Assert.Equal(string.Empty, form.TaskEntryBox.Text);
        Assert.Equal(new[] { "Buy milk:", "Dig:Home" }, Fresh.Stored().Select(t => t.Subject + ":" + t.Categories));
        // Five list items for two tasks: besides the task rows, the list holds three other items.
        Assert.Equal(2, form.Controls.OfType<KListControl>().Single().Count - 3);
    }

    [Fact]
    public void HideShowsOnlyTheChosenCategoryAndClearRemovesTheFilter()
    {
        Fresh.Start(Fresh.NewTask("a", "Home"));
        TaskListForm3 form = Open();
        ManilaButton hide = Private.Get<ManilaButton>(form, "ButtonCategoryHidden");
        form.SetCategory("Home");

        // A non-empty ShownOutlook narrows the visible tasks to its categories; a second click
        // empties it and restores the label.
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

        // Only ShowDated may remain set, since IsHidden applies the first display setting that is
        // set, and ShowAll or ShowIncomplete would take over.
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

    [Fact]
    public void TappingTheRightOfATaskRowCompletesItOnceConfirmed()
    {
        Fresh.Start(Fresh.NewTask("a"));
        TaskListForm3 form = Open();
        KListControl list = Private.Get<KListControl>(form, "TaskList");

        // x = Width - 5 puts the tap at the row's right edge; answering No must leave the task
        // stored incomplete and its row unchecked.
        Answer.Next(Answer.Press(State.GuiText.NoButtonText));
        ((KListControl.IKListItem)Rows(list).Single()).OnMouseUp(list.Width - 5, 5, true);
        Assert.False(Fresh.Stored().Single().Complete);
        Assert.False(Rows(list).Single().Checked);

        Answer.Next(Answer.Press(State.GuiText.YesButtonText));
        ((KListControl.IKListItem)Rows(list).Single()).OnMouseUp(list.Width - 5, 5, true);
        Assert.True(Fresh.Stored().Single().Complete);
    }

    [Fact]
    public void TheSelectedTasksAreDeletedOrGivenANewCategoryOnceConfirmed()
    {
        Fresh.Start(Fresh.NewTask("a"), Fresh.NewTask("b"), Fresh.NewTask("c"));
        TaskListForm form = new TaskListForm { Mode = TaskListForm.SelectionAction.DeleteTasks };
        Private.Call(form, "OnFormLoad", null, EventArgs.Empty);
        Rows(Private.Get<KListControl>(form, "listControl")).Single(r => r.SourceTask.Subject == "a").Checked = true;
        Answer.Next(Answer.Press(State.GuiText.YesButtonText));
        Private.Get<MenuItem>(form, "menuSelect").PerformClick();
        Assert.Equal(new[] { "b", "c" }, Fresh.Stored().Select(t => t.Subject));

        form = new TaskListForm { Mode = TaskListForm.SelectionAction.ChangeCategories };
        Private.Call(form, "OnFormLoad", null, EventArgs.Empty);
        Rows(Private.Get<KListControl>(form, "listControl")).Single(r => r.SourceTask.Subject == "c").Checked = true;
        // Replies are used in order: Yes answers the confirmation, then the handler types a name
        // into the category picker and accepts it.
        Answer.Next(Answer.Press(State.GuiText.YesButtonText), f =>
        {
            ((CategoryPickerForm3)f).searchBox.Text = "Garden";
            Answer.Press("Done")(f);
        });
        Private.Get<MenuItem>(form, "menuSelect").PerformClick();
        Assert.Equal(new[] { "b:", "c:Garden" }, Fresh.Stored().Select(t => t.Subject + ":" + t.Categories));
    }
}
