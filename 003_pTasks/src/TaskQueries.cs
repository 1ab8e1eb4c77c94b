/*
 * Filters, groups and orders the shared State.Tasks according to flags in State.Settings. IsHidden
 * decides visibility for one task. GroupByCategory and GroupByImportance build dictionaries from
 * the tasks it lets through, keyed by category string or importance name. CollectCategories
 * gathers distinct category strings and skips only completed tasks, not IsHidden. SortTasks picks
 * a LINQ ordering from a direction flag and a key flag. Its result is deferred, so the sort runs
 * when the caller enumerates it.
 */
using ValtaTia.ManilaDotNetSDK;
using Microsoft.WindowsMobile.PocketOutlook;
using System;
using System.Collections.Generic;
using System.Linq;
using pTasks;


internal static class TaskQueries
{
    public static bool IsHidden(Task t, bool completeOnly)
    {
        // The category lists are consulted only when completeOnly is true. A listed hidden
        // category hides the task, and a non-empty ShownOutlook hides every category it does not
        // contain.
        if (completeOnly && State.Settings.HiddenOutlook.Contains(t.Categories))
        {
            return true;
        }
        if (completeOnly && State.Settings.ShownOutlook.Count > 0 && !State.Settings.ShownOutlook.Contains(t.Categories))
        {
            return true;
        }
        // The display modes are tested in this order and the first flag that is set decides, so
        // ShowAll overrides the rest.
        if (State.Settings.ShowAll)
        {
            return false;
        }
        if (State.Settings.ShowIncomplete)
        {
            // Hides completed tasks only.
            return t.Complete;
        }
        if (State.Settings.ShowIncompleteStrict)
        {
            // An incomplete task is shown if it has no due date, or if its start date is set and
            // not after today. For example, a task due tomorrow with no start date is hidden. Here
            // t.Complete is false, so returning it means shown.
            if (t.Complete == false)
            {
                if (t.DueDate.Date == State.EmptyDate)
                {
                    return t.Complete;
                }
                if (t.StartDate.Date != State.EmptyDate && t.StartDate.Date <= DateTime.Now.Date)
                {
                    return t.Complete;
                }
            }
            return true;
        }
        if (State.Settings.ShowDated)
        {
            if (t.Complete == false)
            {
                // Only incomplete tasks that have a start date are shown.
                if (t.StartDate.Date != State.EmptyDate)
                {
                    return false;
                }
            }
            return true;
        }
        if (State.Settings.ShowDatedStrict)
        {
            if (t.Complete == false)
            {
                // Shown only when today falls between start and due, both ends inclusive. A task
                // that started yesterday and is due today stays visible.
                if (t.StartDate.Date <= DateTime.Now.Date && t.DueDate.Date >= DateTime.Now.Date)
                {
                    return t.Complete;
                }
            }
            return true;
        }

        // No mode flag is set, so the task is shown.
        return false;
    }

    public static List<string> CollectCategories(bool ignoreComplete)
    {
        List<string> sl = new List<string>();
        foreach (Task t in State.Tasks)
        {
            if (t.Complete && ignoreComplete)
            {
                continue;
            }
            // Linear Contains keeps the first-seen order without duplicates. The caller does the
            // sorting.
            if (!sl.Contains(t.Categories))
            {
                sl.Add(t.Categories);
            }
        }
        return sl;
    }

    public static Dictionary<string, List<Task>> GroupByCategory(bool completeOnly)
    {
        Dictionary<string, List<Task>> dl = new Dictionary<string, List<Task>>();
        foreach (Task t in State.Tasks)
        {
            if (IsHidden(t, completeOnly))
            {
                continue;
            }
            if (!dl.ContainsKey(t.Categories))
            {
                // A list is created the first time a key is seen, so no key maps to an empty list.
                dl.Add(t.Categories, new List<Task>());
            }
            dl[t.Categories].Add(t);
        }
        return dl;
    }

    public static Dictionary<string, List<Task>> GroupByImportance()
    {
        Dictionary<string, List<Task>> dl = new Dictionary<string, List<Task>>();
        foreach (Task t in State.Tasks)
        {
            if (IsHidden(t, true))
            {
                continue;
            }
            // Keys are enum names such as "High", not numbers.
            if (!dl.ContainsKey(t.Importance.ToString()))
            {
                dl.Add(t.Importance.ToString(), new List<Task>());
            }
            dl[t.Importance.ToString()].Add(t);
        }
        return dl;
    }

    /// <summary>
    /// Returns null when neither direction flag is set or no key flag matches the direction taken.
    /// </summary>
    public static IEnumerable<Task> SortTasks(IEnumerable<Task> tl)
    {
        if (State.Settings.SortAscending)
        {
            if (State.Settings.SortAlphabetically)
            {
                return tl.OrderBy(e => e.Subject);
            }
            else if (State.Settings.SortByDue)
            {
                return tl.OrderBy(e => e.DueDate);
            }
            else if (State.Settings.SortByStart)
            {
                return tl.OrderBy(e => e.StartDate);
            }
            else if (State.Settings.SortByCategory)
            {
                return tl.OrderBy(e => e.Categories);
            }
            else if (State.Settings.SortByImportanceDesc)
            {
                // Importance maps through ImportanceRank so ordering follows Low=1, Normal=2, High=3
                // rather than the enum's own values.
                return tl.OrderBy(e => ImportanceRank(e.Importance));
            }
        }
        else if (State.Settings.SortDescending)
        {
            if (State.Settings.SortAlphabetically)
            {
                return tl.OrderByDescending(e => e.Subject);
            }
            else if (State.Settings.SortByDue)
            {
                return tl.OrderByDescending(e => e.DueDate);
            }
            else if (State.Settings.SortByStart)
            {
                return tl.OrderByDescending(e => e.StartDate);
            }
            else if (State.Settings.SortByCategory)
            {
                return tl.OrderByDescending(e => e.Categories);
            }
            else if (State.Settings.SortByImportanceDesc)
            {
                // Descending by rank lists High before Normal before Low.
                return tl.OrderByDescending(e => ImportanceRank(e.Importance));
            }
        }
        return null;
    }

    /// <summary>
    /// Any Importance value other than the three listed throws. Because the sort lambdas are
    /// deferred, that exception surfaces during enumeration, not inside SortTasks.
    /// </summary>
    private static int ImportanceRank(Importance e)
    {
        switch (e)
        {
            case Importance.Low:
                return 1;
            case Importance.Normal:
                return 2;
            case Importance.High:
                return 3;
            default:
                throw new ArgumentOutOfRangeException("Unexpected error. Invalid importance.");
        }
    }
}
