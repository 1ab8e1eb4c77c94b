using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using ValtaTia.ManilaDotNetSDK;

/// <summary>
/// Reads and writes settings by reflection: a node's DisplayText names a field or property on the
/// object held in its Value.
/// </summary>
public static class PropertyBindingHelper
{
  public static object GetMemberValue (SettingNode row)

  {
    // This throws when no member has that name. Members that are neither fields nor properties
    // return null.
    MemberInfo memberInfo = row.Value.GetType ().GetMember (row.DisplayText) [0];
    object result = null;
    switch (memberInfo.MemberType) {
    case MemberTypes.Field:
      result = ((FieldInfo)memberInfo).GetValue (row.Value);
      break;

    case MemberTypes.Property:
      result = ((PropertyInfo)memberInfo).GetValue (row.Value, null);
      break;
      }
    return result;
    }

  public static void SetMemberValue (SettingNode row, object value)

  {
    MemberInfo memberInfo = row.Value.GetType ().GetMember (row.DisplayText) [0];
    switch (memberInfo.MemberType) {
    case MemberTypes.Field:
      ((FieldInfo)memberInfo).SetValue (row.Value, value);
      break;

    case MemberTypes.Property:
      ((PropertyInfo)memberInfo).SetValue (row.Value, value, null);
      break;
      }
    }

  /// <summary>
  /// The member must be a bool, or the cast throws.
  /// </summary>
  public static ManilaPanelOnOffItem.Status GetOnOffStatus (SettingNode row)

  {
    if (!(bool)GetMemberValue (row))
      return ManilaPanelOnOffItem.Status.Off;
    return ManilaPanelOnOffItem.Status.On;
    }

  static bool IsOn (ManilaPanelOnOffItem.Status k)

  {
    return k == ManilaPanelOnOffItem.Status.On;
    }

  /// <summary>
  /// Writes every row's current value back into its setting, then saves all settings once at the
  /// end.
  /// </summary>
  public static void PersistItems (List<ISettingAccessor> rows)

  {
    foreach (ISettingAccessor row in rows) {
      if (row is OnOffItem) {
        SetMemberValue (row.GetSetting(), IsOn (((OnOffItem)row).CurrentStatus));
        }
      if (row is ExclusiveCheckItem2)
        SetMemberValue (row.GetSetting(), row.GetValue());
      // Counter values are converted to int before being stored.
      if (row is CounterItem)
        SetMemberValue (row.GetSetting(), Convert.ToInt32 (row.GetValue()));
      if (row is EnumPickerItem)
        SetMemberValue (row.GetSetting(), row.GetValue());
      if (row is ColorPickerItem)
        SetMemberValue (row.GetSetting(), row.GetValue());
      }

    pTasks.Settings.SaveSettings ();
    }

  /// <summary>
  /// Returns the names of the public static fields, which for an enum type are its values in
  /// declaration order.
  /// </summary>
  public static string[] GetFieldNames (Type type)

  {
    // Any type whose direct base is not the configured type is rejected.
    if (type.BaseType != Type.GetType(StringTable.GetString(843172335)))
      {
    throw new ArgumentException(StringTable.GetString(843172345));
      }
    FieldInfo[] fields = type.GetFields (BindingFlags.Public | BindingFlags.Static);
    string[] array = new string [fields.Length];
    for (int i = 0; i < fields.Length; i++)
      array [i] = fields [i].Name;
    return array;
    }

  public static void AddSeparator (string text, int yIndex, KListControl kListControl)

  {
    text = UiTranslator.TranslateText (text);
    ManilaPanelSeparatorItem pOSectionLabelItem = new ManilaPanelSeparatorItem ();
    pOSectionLabelItem.YIndex = yIndex;
    pOSectionLabelItem.Text = text;
    kListControl.AddItem (pOSectionLabelItem);
    }

  static void AddCounterItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    CounterItem counterItem = new CounterItem (row);
    counterItem.YIndex = yIndex;
    kListControl.AddItem (counterItem);
    counterItem.ShowSeparator = true;
    counterItem.SeparatorColor = Color.White;
    row.Control = counterItem;
    rows.Add (counterItem);
    }

  static void AddExclusiveCheckItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    ExclusiveCheckItem2 pONoneItem_Row = new ExclusiveCheckItem2 ();
    pONoneItem_Row.YIndex = yIndex;
    kListControl.AddItem (pONoneItem_Row);
    pONoneItem_Row.ShowSeparator = true;
    pONoneItem_Row.SeparatorColor = Color.White;
    row.Control = pONoneItem_Row;
    pONoneItem_Row.AssignSetting (row);
    pONoneItem_Row.SetValue(GetMemberValue (row));
    pONoneItem_Row.MainText = UiTranslator.TranslateText(row.Title);
    pONoneItem_Row.SecondaryText = UiTranslator.TranslateText(row.Description);
    rows.Add (pONoneItem_Row);
    }

  static void AddOnOffItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    OnOffItem pOLabeledOnOffItem_Row = new OnOffItem (row);
    pOLabeledOnOffItem_Row.YIndex = yIndex;
    kListControl.AddItem (pOLabeledOnOffItem_Row);
    pOLabeledOnOffItem_Row.ShowSeparator = true;
    pOLabeledOnOffItem_Row.SeparatorColor = Color.White;
    row.Control = pOLabeledOnOffItem_Row;
    rows.Add (pOLabeledOnOffItem_Row);
    }

  static void AddEnumItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    object value = GetMemberValue (row);
    EnumPickerItem pOEnumerationItem_Row = new EnumPickerItem ();
    pOEnumerationItem_Row.YIndex = yIndex;
    kListControl.AddItem (pOEnumerationItem_Row);
    pOEnumerationItem_Row.ShowSeparator = true;
    pOEnumerationItem_Row.SeparatorColor = Color.White;
    pOEnumerationItem_Row.AssignSetting (row);
    pOEnumerationItem_Row.SetValue(GetMemberValue (row));
    // The choices come from the current value's runtime type, so a null value throws here.
    pOEnumerationItem_Row.Options = GetFieldNames (value.GetType ());
    pOEnumerationItem_Row.MainText = UiTranslator.TranslateText(row.Title);
    pOEnumerationItem_Row.SecondaryText = UiTranslator.TranslateText(row.Description);
    row.Control = pOEnumerationItem_Row;
    rows.Add (pOEnumerationItem_Row);
    }

  static void AddColorItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    object value = GetMemberValue (row);
    // The stored integer is read as a packed ARGB colour.
    ColorPickerItem pOIntegerValueItem_Row = new ColorPickerItem (Color.FromArgb (Convert.ToInt32 (value)));
    pOIntegerValueItem_Row.YIndex = yIndex;
    kListControl.AddItem (pOIntegerValueItem_Row);
    pOIntegerValueItem_Row.ShowSeparator = true;
    pOIntegerValueItem_Row.SeparatorColor = Color.White;
    pOIntegerValueItem_Row.AssignSetting (row);
    pOIntegerValueItem_Row.SetValue(GetMemberValue (row));
    pOIntegerValueItem_Row.MainText = UiTranslator.TranslateText(row.Title);
    pOIntegerValueItem_Row.SecondaryText = UiTranslator.TranslateText(row.Description);
    row.Control = pOIntegerValueItem_Row;
    rows.Add (pOIntegerValueItem_Row);
    }

  public static void AddItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    switch (row.Kind) {
    // On/off settings that share a group id become mutually exclusive check items instead of
    // switches.
    case BindingKind.Boolean:
      if (string.IsNullOrEmpty (row.GroupId))
        AddOnOffItem (row, yIndex, kListControl, rows);
      else
        AddExclusiveCheckItem (row, yIndex, kListControl, rows);
      break;

    case BindingKind.Integer:
      AddCounterItem (row, yIndex, kListControl, rows);
      break;

    case BindingKind.Enumeration:
      AddEnumItem (row, yIndex, kListControl, rows);
      break;

    // Integer values are always edited as colours. Kinds not listed here add no row.
    case BindingKind.Color:
      AddColorItem (row, yIndex, kListControl, rows);
      break;
      }
    }
}
