/*
 * Connects settings rows to list controls through reflection. A SettingNode names a field or
 * property (DisplayText) on an object (Value). GetMemberValue and SetMemberValue read and write
 * that member, whichever kind it is. AddItem picks a list item type from the row's Kind, fills it
 * with the current value and adds it to both the list control and a shared list of accessors.
 * PersistItems later walks that same list, writes each item's value back through SetMemberValue
 * and saves the settings once at the end.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using ValtaTia.ManilaDotNetSDK;

public static class PropertyBindingHelper
{
  public static object GetMemberValue (SettingNode row)

  {
    // The member is looked up by name on the runtime type of Value, and the first match is used.
    // If no member has that name, the indexer throws. A member that is neither a field nor a
    // property gives null.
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
    // Uses the same lookup as GetMemberValue. If the member is neither a field nor a property,
    // nothing is written. The value must already have the member's type, because SetValue does not
    // convert it.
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

  public static ManilaPanelOnOffItem.Status GetOnOffStatus (SettingNode row)

  {
    // The member must hold a bool. Any other type makes the unboxing cast throw.
    if (!(bool)GetMemberValue (row))
      return ManilaPanelOnOffItem.Status.Off;
    return ManilaPanelOnOffItem.Status.On;
    }

  static bool IsOn (ManilaPanelOnOffItem.Status k)

  {
    return k == ManilaPanelOnOffItem.Status.On;
    }

  /// <summary>
  /// Takes the accessors collected by the Add methods below. Each one's current value is written
  /// back to the member it was built from.
  /// </summary>
  public static void PersistItems (List<ISettingAccessor> rows)

  {
    foreach (ISettingAccessor row in rows) {
      if (row is OnOffItem) {
        // On/off items hold a status rather than a bool, so the status is turned back into true or
        // false before it is stored.
        SetMemberValue (row.GetSetting(), IsOn (((OnOffItem)row).CurrentStatus));
        }
      if (row is ExclusiveCheckItem2)
        SetMemberValue (row.GetSetting(), row.GetValue());
      if (row is CounterItem)
        SetMemberValue (row.GetSetting(), Convert.ToInt32 (row.GetValue()));
      if (row is EnumPickerItem)
        SetMemberValue (row.GetSetting(), row.GetValue());
      if (row is ColorPickerItem)
        SetMemberValue (row.GetSetting(), row.GetValue());
      }

    // Runs once after the loop, even when the list is empty, so every change made in one pass is
    // saved together.
    pTasks.Settings.SaveSettings ();
    }

  public static string[] GetFieldNames (Type type)

  {
    // The type's direct base type must equal the type named by the looked-up string. Anything else
    // is refused with an ArgumentException.
    if (type.BaseType != Type.GetType(StringTable.GetString(843172335)))
      {
    throw new ArgumentException(StringTable.GetString(843172345));
      }
    // The names come back in the order reflection returns the public static fields. They become
    // the choices shown by the enum picker.
    FieldInfo[] fields = type.GetFields (BindingFlags.Public | BindingFlags.Static);
    string[] array = new string [fields.Length];
    for (int i = 0; i < fields.Length; i++)
      array [i] = fields [i].Name;
    return array;
    }

  public static void AddSeparator (string text, int yIndex, KListControl kListControl)

  {
    text = UiTranslator.TranslateText (text);
    ManilaPanelSeparatorItem separatorItem = new ManilaPanelSeparatorItem ();
    separatorItem.YIndex = yIndex;
    separatorItem.Text = text;
    kListControl.AddItem (separatorItem);
    }

  static void AddCounterItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    CounterItem counterItem = new CounterItem (row);
    counterItem.YIndex = yIndex;
    kListControl.AddItem (counterItem);
    counterItem.ShowSeparator = true;
    counterItem.SeparatorColor = Color.White;
    // Each Add method stores the new control on the row and appends it to rows. That list is what
    // PersistItems uses to save values later.
    row.Control = counterItem;
    rows.Add (counterItem);
    }

  static void AddExclusiveCheckItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    ExclusiveCheckItem2 checkItem = new ExclusiveCheckItem2 ();
    checkItem.YIndex = yIndex;
    kListControl.AddItem (checkItem);
    checkItem.ShowSeparator = true;
    checkItem.SeparatorColor = Color.White;
    row.Control = checkItem;
    // The setting is assigned before SetValue, so the item knows which row the value belongs to.
    checkItem.AssignSetting (row);
    checkItem.SetValue(GetMemberValue (row));
    checkItem.MainText = UiTranslator.TranslateText(row.Title);
    checkItem.SecondaryText = UiTranslator.TranslateText(row.Description);
    rows.Add (checkItem);
    }

  static void AddOnOffItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    OnOffItem onOffItem = new OnOffItem (row);
    onOffItem.YIndex = yIndex;
    kListControl.AddItem (onOffItem);
    onOffItem.ShowSeparator = true;
    onOffItem.SeparatorColor = Color.White;
    row.Control = onOffItem;
    rows.Add (onOffItem);
    }

  static void AddEnumItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    // The current value's runtime type supplies the option names, so a null value would throw when
    // GetType is called.
    object value = GetMemberValue (row);
    EnumPickerItem enumItem = new EnumPickerItem ();
    enumItem.YIndex = yIndex;
    kListControl.AddItem (enumItem);
    enumItem.ShowSeparator = true;
    enumItem.SeparatorColor = Color.White;
    enumItem.AssignSetting (row);
    enumItem.SetValue(GetMemberValue (row));
    enumItem.Options = GetFieldNames (value.GetType ());
    enumItem.MainText = UiTranslator.TranslateText(row.Title);
    enumItem.SecondaryText = UiTranslator.TranslateText(row.Description);
    row.Control = enumItem;
    rows.Add (enumItem);
    }

  static void AddColorItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    object value = GetMemberValue (row);
    // The stored integer is read as an ARGB colour. For example, -16777216 is 0xFF000000, which is
    // opaque black.
    ColorPickerItem colorItem = new ColorPickerItem (Color.FromArgb (Convert.ToInt32 (value)));
    colorItem.YIndex = yIndex;
    kListControl.AddItem (colorItem);
    colorItem.ShowSeparator = true;
    colorItem.SeparatorColor = Color.White;
    colorItem.AssignSetting (row);
    colorItem.SetValue(GetMemberValue (row));
    colorItem.MainText = UiTranslator.TranslateText(row.Title);
    colorItem.SecondaryText = UiTranslator.TranslateText(row.Description);
    row.Control = colorItem;
    rows.Add (colorItem);
    }

  public static void AddItem (SettingNode row, int yIndex, KListControl kListControl, List<ISettingAccessor> rows)

  {
    // A Boolean with no group gets an independent on/off switch. One with a GroupId gets a check
    // item that works as part of that group. Kinds not listed here add nothing to the list or to
    // rows.
    switch (row.Kind) {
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

    case BindingKind.Color:
      AddColorItem (row, yIndex, kListControl, rows);
      break;
      }
    }
}
