public sealed partial class TaskListForm
{
    /// <summary>
    /// What the selected tasks are picked for.
    /// </summary>
    public enum SelectionAction
    {
        DeleteTasks,
        ChangeCategories,
    }
}
