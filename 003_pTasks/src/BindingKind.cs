/// <summary>
/// How a setting is edited on the settings form: an on/off row (or an exclusive check row when the
/// setting belongs to a group), a counter, a list of an enum's values, or a colour stored as an int.
/// </summary>
public enum BindingKind
{
    Boolean,
    Enumeration,
    Integer,
    Color,
}
