/*
 * Makes the check boxes in CategoryPickerForm2.ListItems act like radio buttons: checking one
 * unchecks the rest, and the only checked box cannot be unchecked.
 */
using ValtaTia.ManilaDotNetSDK;

public sealed class ExclusiveCheckBoxItem : ManilaPanelCheckBoxItem, KListControl.IKListItem
{
    /// <summary>
    /// Default constructor.
    /// </summary>
    public ExclusiveCheckBoxItem()
    {
    }

    public void OnMouseUp(int x, int y, bool bubbleEvent)
    {
        bool currentValue = Checked;
        bool anyChecked = false;

        base.OnMouseUp(x, y, bubbleEvent);

        foreach (ExclusiveCheckBoxItem t in CategoryPickerForm2.ListItems)
        {
            if (t.Checked)
                anyChecked = true;
            if (t != this && Checked)
                t.Checked = false;
        }

        // The box was checked, the base toggle cleared it, and no other box is checked, so it is
        // restored to keep one selection.
        if (currentValue == true && Checked == false && anyChecked == false)
            Checked = true;

    }
}
