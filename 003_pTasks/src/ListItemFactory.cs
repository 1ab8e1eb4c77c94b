/*
 * Creates list rows at a given Y index and adds them to a KListControl. The forms use a header
 * item with empty text as a blank trailing row.
 */
using ValtaTia.ManilaDotNetSDK;
using Microsoft.WindowsMobile.PocketOutlook;

public sealed class ListItemFactory
{
    public static void AddHeaderItem(string text, KListControl listControl, int y)
    {
        ManilaPanelItem item = new ManilaPanelItem();
        item.YIndex = y;
        listControl.AddItem(item);
        item.ShowSeparator = false;
        item.MainText = text;
        item.SecondaryText = string.Empty;
    }

    public static TaskListItem AddTaskItem(Task task, KListControl listControl, int y, bool isReadOnly)
    {
        TaskListItem item = new TaskListItem(task);
        item.IsReadOnly = isReadOnly;
        item.YIndex = y;
        listControl.AddItem(item);
        // Called after AddItem, once the item belongs to the list.
        item.RefreshContent();
        return item;
    }
}
