using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.WindowsMobile.PocketOutlook;
using pTasks;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// Sets up the program's global state as Program.Main and the main form's Load do, over a new task
/// store and default settings.
/// </summary>
static class Fresh
{
    public static readonly string SettingsFile = State.PathDirectory + StringTable.GetString(843172660);

    public static void Start(params Task[] tasks)
    {
        Environment.SetEnvironmentVariable("PTASKS_STORE", Path.GetTempFileName());
        File.Delete(Environment.GetEnvironmentVariable("PTASKS_STORE"));
        File.Delete(SettingsFile);
        State.Settings = new Settings();
        State.Initialise();
        State.GuiText = new GuiTextStrings();
        State.Session = new OutlookSession();
        State.Tasks = State.Session.Tasks.Items;
        foreach (Task t in tasks)
            State.Tasks.Add(t);
        Settings.PopulateTree();
    }

    public static Task NewTask(string subject, string category = "", bool complete = false)
    {
        return new Task { Subject = subject, Categories = category, Complete = complete };
    }

    /// <summary>
    /// The tasks as a new session reads them from the store.
    /// </summary>
    public static List<Task> Stored()
    {
        return new List<Task>(new OutlookSession().Tasks.Items);
    }
}

static class Private
{
    public static T Get<T>(object o, string field)
    {
        return (T)o.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(o);
    }

    public static object Call(object o, string method, params object[] args)
    {
        Type type = o.GetType();
        while (type.GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.DeclaredOnly) == null)
            type = type.BaseType;
        try
        {
            return type.GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.DeclaredOnly).Invoke(o, args);
        }
        catch (TargetInvocationException e)
        {
            throw e.InnerException;
        }
    }

    /// <summary>
    /// Clicks a control as a tap would.
    /// </summary>
    public static void Click(Control c)
    {
        Call(c, "OnClick", EventArgs.Empty);
    }
}

static class Answer
{
    /// <summary>
    /// Answers the next modal forms, one step each, from inside their own message loops.
    /// </summary>
    public static void Next(params Action<Form>[] steps)
    {
        HashSet<Form> done = new HashSet<Form>();
        Timer timer = new Timer { Interval = 50 };
        timer.Tick += delegate
        {
            foreach (Form f in Application.OpenForms)
            {
                if (!f.Modal || !f.Visible || done.Contains(f))
                    continue;
                done.Add(f);
                if (done.Count == steps.Length)
                    timer.Stop();
                steps[done.Count - 1](f);
                return;
            }
        };
        timer.Start();
    }

    /// <summary>
    /// Presses the button, or picks the menu item, with the given text.
    /// </summary>
    public static Action<Form> Press(string text)
    {
        return f =>
        {
            Button b = Find(f, text);
            if (b != null)
            {
                b.PerformClick();
                return;
            }
            foreach (MenuItem item in f.Menu.MenuItems)
                if (item.Text == text)
                    item.PerformClick();
        };
    }

    static Button Find(Control parent, string text)
    {
        foreach (Control c in parent.Controls)
        {
            if (c is Button && c.Text == text)
                return (Button)c;
            Button inner = Find(c, text);
            if (inner != null)
                return inner;
        }
        return null;
    }
}
