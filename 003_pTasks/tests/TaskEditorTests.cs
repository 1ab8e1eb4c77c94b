/*
 * Drives TaskEditorForm through its private fields and handlers: filling in a new task, refusing
 * invalid ones, editing an existing task, linking the due and start dates, editing notes in a
 * second form and sharing the task. Saved results are read with Fresh.Stored, which opens a new
 * session on the store file, so they show what was written rather than what sits in memory.
 * Message boxes and the notes form are modal, so their answers are queued with Answer.Next before
 * the call that opens them.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.WindowsMobile.PocketOutlook;
using ValtaTia.ManilaDotNetSDK;
using pTasks;
using Xunit;

public class TaskEditorTests
{
    /// <summary>
    /// Sets the subject and notes boxes directly, as typing would leave them.
    /// </summary>
    static void Type(TaskEditorForm editor, string subject, string notes)
    {
        Private.Get<ManilaNewTextBox>(editor, "ManilaNewTextBox1").Text = subject;
        Private.Get<TextBox>(editor, "TextBox1").Text = notes;
    }

    [Fact]
    public void SavingANewTaskStoresTheFormsValues()
    {
        Fresh.Start();
        TaskEditorForm editor = new TaskEditorForm();
        Type(editor, "Call Bob", "about the roof");
        // Ticking the due box gives the task today's due date, while the start date stays at
        // State.EmptyDate.
        Private.Get<ManilaCheckBox>(editor, "CheckBoxSetDue").Checked = true;

        Private.Call(editor, "Save");

        Task saved = Fresh.Stored().Single();
        Assert.Equal("Call Bob", saved.Subject);
        Assert.Equal("about the roof", saved.Body);
        Assert.Equal("", saved.Categories);
        Assert.Equal(Importance.Normal, saved.Importance);
        Assert.Equal(DateTime.Now.Date, saved.DueDate.Date);
        Assert.Equal(State.EmptyDate, saved.StartDate);
    }

    [Fact]
    public void ATaskWithoutSubjectOrThatStartsAfterItIsDueIsNotSaved()
    {
        Fresh.Start();
        TaskEditorForm editor = new TaskEditorForm();
        // A task without a subject is refused with a message that is closed with OK, and nothing
        // is added.
        Answer.Next(Answer.Press(State.GuiText.OkButtonText));
        Private.Call(editor, "Save");
        Assert.Empty(State.Tasks);

        editor = new TaskEditorForm();
        Type(editor, "Paint", "");
        Private.Get<DateTimePicker>(editor, "dpDueDate").Value = DateTime.Now.Date;
        // A start one day after the due date is refused the same way.
        Private.Get<DateTimePicker>(editor, "dpStartDate").Value = DateTime.Now.Date.AddDays(1);
        Answer.Next(Answer.Press(State.GuiText.OkButtonText));
        Private.Call(editor, "Save");
        Assert.Empty(State.Tasks);
    }

    [Fact]
    public void EditingATaskWritesTheChangesOnlyWhenTheyAreConfirmed()
    {
        Fresh.Start(new Task { Subject = "Old", Body = "notes" });
        Task task = State.Tasks.Single();

        // Opened with an ItemId, the editor loads that task's fields.
        TaskEditorForm editor = new TaskEditorForm(task.ItemId);
        Assert.Equal("Old", Private.Get<ManilaNewTextBox>(editor, "ManilaNewTextBox1").Text);
        Type(editor, "New", "notes");
        // Saving an edit asks for confirmation: No leaves the stored subject at Old, and Yes
        // writes New.
        Answer.Next(Answer.Press(State.GuiText.NoButtonText));
        Private.Call(editor, "Save");
        Assert.Equal("Old", Fresh.Stored().Single().Subject);

        editor = new TaskEditorForm(task.ItemId);
        Type(editor, "New", "notes");
        Answer.Next(Answer.Press(State.GuiText.YesButtonText));
        Private.Call(editor, "Save");
        Assert.Equal("New", Fresh.Stored().Single().Subject);
    }

    [Fact]
    public void TurningTheDueDateOffClearsTheStartDate()
    {
        Fresh.Start();
        TaskEditorForm editor = new TaskEditorForm();
        ManilaCheckBox due = Private.Get<ManilaCheckBox>(editor, "CheckBoxSetDue");
        ManilaCheckBox start = Private.Get<ManilaCheckBox>(editor, "CheckBoxAlarmOn");
        DateTimePicker startDate = Private.Get<DateTimePicker>(editor, "dpStartDate");

        due.Checked = true;
        // Ticking due enables the start box, and ticking start sets the start date to today.
        Assert.True(start.Enabled);
        start.Checked = true;
        Assert.Equal(DateTime.Now.Date, startDate.Value.Date);

        // Unticking due also unticks start and puts both dates back to State.EmptyDate.
        due.Checked = false;
        Assert.False(start.Checked);
        Assert.Equal(State.EmptyDate, startDate.Value);
        Assert.Equal(State.EmptyDate, Private.Get<DateTimePicker>(editor, "dpDueDate").Value);
    }

    [Fact]
    public void NotesComeBackFromTheNotesEditor()
    {
        Fresh.Start();
        TaskEditorForm editor = new TaskEditorForm();
        Type(editor, "Paint", "old notes");
        // Runs inside the notes form: checks that it opened with the editor's notes, replaces them
        // and presses its button, whose text comes from the string table.
        Answer.Next(f =>
        {
            Assert.Equal("old notes", Private.Get<TextBox>(f, "textBox").Text);
            Private.Get<TextBox>(f, "textBox").Text = "new notes";
            Answer.Press(StringTable.GetString(843170568))(f);
        });

        Private.Call(editor, "ManilaButton4_Click", null, null);

        Assert.Equal("new notes", Private.Get<TextBox>(editor, "TextBox1").Text);
    }

    [Fact]
    public void SharingComposesAnEmailAndAnSmsOfTheTask()
    {
        Fresh.Start();
        TaskEditorForm editor = new TaskEditorForm();
        Type(editor, "Paint", "the fence");
        TextWriter console = Console.Out;
        // The compose calls write each message to standard output, which is captured here and
        // given back in finally even if a handler throws.
        StringWriter output = new StringWriter();
        Console.SetOut(output);
        try
        {
            Private.Call(editor, "MenuItem1_Click", null, null);
            Private.Call(editor, "MenuItem2_Click", null, null);
        }
        finally
        {
            Console.SetOut(console);
        }

        Assert.Contains("Subject: Task: Paint", output.ToString());
        Assert.Contains("Notes: the fence", output.ToString());
        Assert.Contains("SMS: Paint", output.ToString());
    }
}
