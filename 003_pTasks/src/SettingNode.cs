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
    /// Overload for rows that belong to an exclusive check group; GroupId is readonly and can only
    /// be set here.
    /// </summary>
    public SettingNode(string px, string ppName, string ppData, string pName, BindingKind ppType, string pGroup) : this(px, ppName, ppData, pName, ppType)
    {
        GroupId = pGroup;
    }
    public SettingNode(string px, string ppName, string ppData, string pName, BindingKind ppType)
    {
        this.Initialize(ppName, ppData, ppType, px, pName);
    }
    public override string ToString()
    {
        return this.DisplayText;
    }
    /// <summary>
    /// Arguments are stored crosswise: GroupKey gets the second constructor argument, Title the
    /// third, Name the first and Description the fourth.
    /// </summary>
    private void Initialize(string _Name, string _ppData, BindingKind _ppType, string _X, string _Y)
    {
        this.GroupKey = _Name;
        this.Title = _ppData;
        this.Kind = _ppType;
        this.Name = _X;
        this.Description = _Y;
    }
}
