/*
 * A settings-list on/off switch bound to one SettingNode. The constructor takes its starting
 * status from the setting and its texts from the translator. GetValue and SetValue pass the status
 * boxed as ManilaPanelOnOffItem.Status.
 */
using ValtaTia.ManilaDotNetSDK;
using static ValtaTia.ManilaDotNetSDK.KListControl;

public sealed class OnOffItem : ManilaPanelOnOffItem, IKListItem, ISettingAccessor
{
    // Metodi
    public void OnMouseUp(int Xpos, int Ypos, bool isSamePoint)
    {
        base.OnMouseUp(Xpos, Ypos, isSamePoint);
    }
    
    public OnOffItem(SettingNode setting)
    {
        this.AssignSetting(setting);
        // The initial on/off state comes from the bound setting.
        base.CurrentStatus = PropertyBindingHelper.GetOnOffStatus(setting);
        base.MainText = UiTranslator.TranslateText(setting.Title);
        base.SecondaryText = UiTranslator.TranslateText(setting.Description);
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
        return base.CurrentStatus;
    }
    /// <summary>
    /// The value must be a boxed Status; any other type makes the cast throw.
    /// </summary>
    public void SetValue(object value)
    {
        base.CurrentStatus = (ManilaPanelOnOffItem.Status)value;
    }
}
