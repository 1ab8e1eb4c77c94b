/*
 * A check box that acts like a radio button within a group: the settings in its GroupKey category
 * that share its GroupId. After the base handler runs, a checked item unchecks every other
 * ExclusiveCheckItem2 in the group. An unchecked item checks itself again if no member is left on,
 * so the group is not left empty.
 */
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

public sealed class ExclusiveCheckItem2 : ManilaPanelCheckBoxItem, IKListItem, ISettingAccessor
{
    // Metodi
    public void OnMouseUp(int Xpos, int Ypos, bool isSamePoint)
    {
        base.OnMouseUp(Xpos, Ypos, isSamePoint);

        if (this.Checked)
        {
            foreach (SettingNode node in pTasks.State.SettingsTree.entriesByCategory[this.GetSetting().GroupKey])
            {
                if (node.GroupId == this.GetSetting().GroupId)
                {
                    if (node == this.GetSetting())
                        continue;

                    if (node.Control is ExclusiveCheckItem2)
                        ((ExclusiveCheckItem2)node.Control).Checked = false;
                }
            }
        }
        else
        {
            // Example: if A is the only checked item and a tap leaves it unchecked, the loop finds
            // none on, including A itself, so A is checked again.
            var oneOn = false;
            foreach (SettingNode node in pTasks.State.SettingsTree.entriesByCategory[this.GetSetting().GroupKey])
            {
                if (node.GroupId == this.GetSetting().GroupId && ((ExclusiveCheckItem2)node.Control).Checked)
                    oneOn = true;
            }

            if (!oneOn)
                this.Checked = true;
        }
    }

    private SettingNode setting;
    public SettingNode GetSetting()
    {
        return this.setting;
    }

    public void AssignSetting(SettingNode value)
    {
        this.setting = value;
    }

    public object GetValue()
    {
        return base.Checked;
    }
    public void SetValue(object value)
    {
        base.Checked = (bool)value;
    }
}
