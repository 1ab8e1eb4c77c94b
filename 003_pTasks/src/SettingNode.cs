/*
 * An attribute on a field or property that describes one setting: its grouping, title, description
 * and binding kind. It also holds runtime slots for the setting's value and for the panel item
 * shown for it. GroupKey selects a category list, and GroupId marks the exclusive group within it
 * that ExclusiveCheckItem2 compares.
 */
using ValtaTia.ManilaDotNetSDK;
using System;
using System.Windows.Forms;

// Property
[AttributeUsage(
            AttributeTargets.Property | AttributeTargets.Field
            , AllowMultiple = false)]
public sealed class SettingNode : Attribute
{
    
    // Parametri dell'attributo
    public string Title;
    public BindingKind Kind;
    public string GroupKey;
    public string DisplayText;
    public object Value;   // VALORE

    public string Name;
    public readonly string GroupId;
    public ISettingAccessor Control; // Item associato (a se) nel panel
    public string Description;
    /// <summary>
    /// GroupId is readonly and only this constructor sets it, so nodes built with the other
    /// overload keep it null.
    /// </summary>
    public SettingNode(string name, string groupKey, string title, string description, BindingKind kind, string groupId) : this(name, groupKey, title, description, kind)
    {
        GroupId = groupId;
    }
    public SettingNode(string name, string groupKey, string title, string description, BindingKind kind)
    {
        this.Initialize(groupKey, title, kind, name, description);
    }
    public override string ToString()
    {
        return this.DisplayText;
    }
    private void Initialize(string groupKey, string title, BindingKind kind, string name, string description)
    {
        this.GroupKey = groupKey;
        this.Title = title;
        this.Kind = kind;
        this.Name = name;
        this.Description = description;
    }
}
