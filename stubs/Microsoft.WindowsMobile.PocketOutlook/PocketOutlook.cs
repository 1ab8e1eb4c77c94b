// Stand-in for the phone's Pocket Outlook task store and messaging (Microsoft.WindowsMobile.PocketOutlook),
// which cannot be had here. Only the members that pTasks calls are written.
// The store keeps its tasks in one XML file, named by the environment variable PTASKS_STORE (by
// default tasks.xml beside the program): a new session reads it, and Add, Update and Delete write it.
// The compose forms of the phone's messaging program are replaced by writing the composed message to
// standard output.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.WindowsMobile.PocketOutlook
{
    public enum Importance { Low, Normal, High }

    public sealed class OutlookSession : IDisposable
    {
        public OutlookSession()
        {
            string path = Environment.GetEnvironmentVariable("PTASKS_STORE");
            Tasks = new TaskFolder(new TaskCollection(string.IsNullOrEmpty(path) ? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tasks.xml") : path));
        }

        public TaskFolder Tasks { get; private set; }

        /// <summary>
        /// The phone's messaging accounts; here one account stands for them.
        /// </summary>
        public EmailAccountCollection EmailAccounts { get; } = new EmailAccountCollection();

        public void Dispose() { }
    }

    public sealed class TaskFolder
    {
        internal TaskFolder(TaskCollection items) { Items = items; }

        public TaskCollection Items { get; private set; }
    }

    public sealed class TaskCollection : IEnumerable<Task>
    {
        private readonly List<Task> tasks = new List<Task>();
        private readonly string path;
        private int lastId;

        /// <summary>
        /// Reads the store file; a task element may leave out any field, which then keeps a new
        /// task's value.
        /// </summary>
        internal TaskCollection(string path)
        {
            this.path = path;
            if (!File.Exists(path))
                return;
            foreach (XElement e in XDocument.Load(path).Root.Elements("Task"))
            {
                Task t = new Task();
                t.Subject = (string)e.Element("Subject") ?? t.Subject;
                t.Categories = (string)e.Element("Categories") ?? t.Categories;
                t.Body = (string)e.Element("Body") ?? t.Body;
                t.Complete = (bool?)e.Element("Complete") ?? t.Complete;
                t.Importance = e.Element("Importance") == null ? t.Importance : (Importance)Enum.Parse(typeof(Importance), e.Element("Importance").Value, true);
                t.StartDate = (DateTime?)e.Element("StartDate") ?? t.StartDate;
                t.DueDate = (DateTime?)e.Element("DueDate") ?? t.DueDate;
                t.ReminderSet = (bool?)e.Element("ReminderSet") ?? t.ReminderSet;
                t.ReminderTime = (DateTime?)e.Element("ReminderTime") ?? t.ReminderTime;
                Attach(t);
            }
        }

        public void Add(Task task)
        {
            Attach(task);
            Save();
        }

        private void Attach(Task task)
        {
            task.Owner = this;
            task.ItemId = new ItemId(++lastId);
            tasks.Add(task);
        }

        internal void Remove(Task task)
        {
            tasks.Remove(task);
            Save();
        }

        internal void Save()
        {
            new XElement("Tasks", tasks.Select(t => new XElement("Task",
                new XElement("Subject", t.Subject),
                new XElement("Categories", t.Categories),
                new XElement("Body", t.Body),
                new XElement("Complete", t.Complete),
                new XElement("Importance", t.Importance),
                new XElement("StartDate", t.StartDate),
                new XElement("DueDate", t.DueDate),
                new XElement("ReminderSet", t.ReminderSet),
                new XElement("ReminderTime", t.ReminderTime)))).Save(path);
        }

        public IEnumerator<Task> GetEnumerator() { return tasks.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public sealed class Task
    {
        /// <summary>
        /// The value of a date that is not set: a date without a time part that a DateTimePicker
        /// accepts.
        /// </summary>
        private static readonly DateTime NoDate = new DateTime(1800, 1, 1);

        public string Subject = string.Empty;
        public string Categories = string.Empty;
        public string Body = string.Empty;
        public bool Complete;
        public Importance Importance = Importance.Normal;
        public DateTime StartDate = NoDate;
        public DateTime DueDate = NoDate;
        public bool ReminderSet;
        public DateTime ReminderTime = NoDate;

        internal TaskCollection Owner;

        /// <summary>
        /// Given when the task enters the store, unique within the session.
        /// </summary>
        public ItemId ItemId { get; internal set; }

        /// <summary>
        /// Writes the task back to the store; a task not yet added has nothing to write.
        /// </summary>
        public void Update()
        {
            if (Owner != null)
                Owner.Save();
        }

        public void Delete()
        {
            if (Owner != null)
                Owner.Remove(this);
            Owner = null;
        }
    }

    public sealed class ItemId
    {
        private readonly int id;

        internal ItemId(int id) { this.id = id; }

        public static bool operator ==(ItemId a, ItemId b)
        {
            return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : !ReferenceEquals(b, null) && a.id == b.id;
        }

        public static bool operator !=(ItemId a, ItemId b) { return !(a == b); }

        public override bool Equals(object obj) { return this == obj as ItemId; }

        public override int GetHashCode() { return id; }
    }

    public sealed class EmailAccount { }

    public sealed class EmailAccountCollection
    {
        private readonly EmailAccount[] accounts = { new EmailAccount() };

        public EmailAccount this[int index] { get { return accounts[index]; } }

        public int Count { get { return accounts.Length; } }
    }

    public sealed class Recipient
    {
        public Recipient(string name, string address)
        {
            Name = name;
            Address = address;
        }

        public string Name { get; private set; }
        public string Address { get; private set; }
    }

    public sealed class EmailMessage
    {
        public string Subject = string.Empty;
        public string BodyText = string.Empty;
        public List<Recipient> To = new List<Recipient>();
    }

    public sealed class SmsMessage
    {
        public string Body = string.Empty;
    }

    /// <summary>
    /// The phone's messaging program: here the message that its compose form would open with is
    /// written to standard output.
    /// </summary>
    public static class MessagingApplication
    {
        public static void DisplayComposeForm(EmailAccount account, EmailMessage message)
        {
            DisplayComposeForm(message);
        }

        public static void DisplayComposeForm(EmailMessage message)
        {
            Console.WriteLine("E-mail to: " + string.Join(", ", message.To.Select(r => r.Name + " <" + r.Address + ">")));
            Console.WriteLine("Subject: " + message.Subject);
            Console.WriteLine(message.BodyText);
        }

        public static void DisplayComposeForm(SmsMessage message)
        {
            Console.WriteLine("SMS: " + message.Body);
        }
    }
}
