/*
 * Checks TaskQueries: which tasks IsHidden hides under the display and category filters, how
 * visible tasks are grouped by category and importance, and how SortTasks orders them. Each test
 * starts from Fresh.Start and then changes State.Settings, which the queries read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.WindowsMobile.PocketOutlook;
using pTasks;
using Xunit;

public class TaskQueriesTests
{
    /// <summary>
    /// Read once, when the class loads.
    /// </summary>
    static readonly DateTime Today = DateTime.Now.Date;

    static void Only(Action<Settings> set)
    {
        // Clears all five display filters so that only the one set afterwards applies.
        State.Settings.ShowAll = State.Settings.ShowIncomplete = State.Settings.ShowIncompleteStrict = State.Settings.ShowDated = State.Settings.ShowDatedStrict = false;
        set(State.Settings);
    }

    [Fact]
    public void TheFirstDisplayFilterThatIsSetDecidesWhichTasksShow()
    {
        Fresh.Start();
        Task done = Fresh.NewTask("done", complete: true);
        Task undated = Fresh.NewTask("undated");
        // later starts in two days, and now started yesterday and is due tomorrow.
        Task later = new Task { Subject = "later", StartDate = Today.AddDays(2), DueDate = Today.AddDays(5) };
        Task now = new Task { Subject = "now", StartDate = Today.AddDays(-1), DueDate = Today.AddDays(1) };
        Task[] all = { done, undated, later, now };
        Func<string> shown = () => string.Join(",", all.Where(t => !TaskQueries.IsHidden(t, true)).Select(t => t.Subject));

        // With fresh settings, only the completed task is hidden.
        Assert.Equal("undated,later,now", shown());
        Only(s => s.ShowAll = true);
        Assert.Equal("done,undated,later,now", shown());
        // The strict incomplete filter also drops later, which has not started; ShowDated drops
        // the undated tasks; the strict dated filter keeps only now, which is dated and started.
        Only(s => s.ShowIncompleteStrict = true);
        Assert.Equal("undated,now", shown());
        Only(s => s.ShowDated = true);
        Assert.Equal("later,now", shown());
        Only(s => s.ShowDatedStrict = true);
        Assert.Equal("now", shown());
        // With no display filter set, nothing is hidden.
        Only(s => { });
        Assert.Equal("done,undated,later,now", shown());
    }

    [Fact]
    public void CategoryFiltersApplyOnlyWhereAskedAndHiddenWinsOverShown()
    {
        Fresh.Start();
        Task home = Fresh.NewTask("a", "Home");
        Task work = Fresh.NewTask("b", "Work");

        // A hidden category hides its tasks only when the second argument is true.
        State.Settings.HiddenOutlook.Add("Home");
        Assert.True(TaskQueries.IsHidden(home, true));
        Assert.False(TaskQueries.IsHidden(home, false));
        Assert.False(TaskQueries.IsHidden(work, true));

        // Once a category is listed as shown, tasks of other categories are hidden, and Home stays
        // hidden because it is still on the hidden list.
        State.Settings.ShownOutlook.Add("Home");
        Assert.True(TaskQueries.IsHidden(home, true));
        Assert.True(TaskQueries.IsHidden(work, true));
    }

    [Fact]
    public void GroupsHoldTheVisibleTasksOfEachCategoryAndImportance()
    {
        Fresh.Start(Fresh.NewTask("a", "Work"), Fresh.NewTask("b", "Home"), Fresh.NewTask("c", "Work"),
            Fresh.NewTask("d", "Old", complete: true), new Task { Subject = "e", Importance = Importance.High });

        Dictionary<string, List<Task>> byCategory = TaskQueries.GroupByCategory(true);
        // Keys follow first appearance, the uncategorised High task falls under the empty key, and
        // the completed task in Old is left out.
        Assert.Equal(new[] { "Work", "Home", "" }, byCategory.Keys);
        Assert.Equal(new[] { "a", "c" }, byCategory["Work"].Select(t => t.Subject));
        Assert.Equal(new[] { "Normal", "High" }, TaskQueries.GroupByImportance().Keys);

        Assert.Equal(new[] { "Work", "Home", "" }, TaskQueries.CollectCategories(true));
        // Passing false keeps hidden tasks too, so Old appears.
        Assert.Equal(new[] { "Work", "Home", "Old", "" }, TaskQueries.CollectCategories(false));
    }

    [Fact]
    public void TasksSortByTheChosenTypeAndOrder()
    {
        Fresh.Start();
        Task[] tasks =
        {
            new Task { Subject = "b", Importance = Importance.High, DueDate = Today.AddDays(1), Categories = "Z" },
            new Task { Subject = "c", Importance = Importance.Low, DueDate = Today.AddDays(3), Categories = "X" },
            new Task { Subject = "a", Importance = Importance.Normal, DueDate = Today.AddDays(2), Categories = "Y" },
        };
        Func<string> sorted = () => string.Join("", TaskQueries.SortTasks(tasks).Select(t => t.Subject));

        // Fresh settings sort alphabetically: a, b, c.
        Assert.Equal("abc", sorted());
        State.Settings.SortAlphabetically = false;
        State.Settings.SortByImportanceDesc = true;
        // Expected order is c (Low), a (Normal), b (High).
        Assert.Equal("cab", sorted());
        State.Settings.SortByImportanceDesc = false;
        State.Settings.SortByCategory = true;
        // Categories X, Y and Z give c, a, b.
        Assert.Equal("cab", sorted());
        State.Settings.SortByCategory = false;
        State.Settings.SortByDue = true;
        State.Settings.SortAscending = false;
        State.Settings.SortDescending = true;
        // Due dates descending: c in three days, a in two, b in one.
        Assert.Equal("cab", sorted());
        State.Settings.SortDescending = false;
        // With due sorting chosen but neither direction set, SortTasks returns null.
        Assert.Null(TaskQueries.SortTasks(tasks));
    }
}
