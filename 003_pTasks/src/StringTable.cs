using System.Globalization;

/// <summary>
/// Stand-in for the program's hidden string table. The strings are hidden from readers of the source
/// and are not decoded here: GetString returns the id's own decimal digits.
/// </summary>
public static class StringTable
{
    public static string GetString(int id)
    {
        return id.ToString(CultureInfo.InvariantCulture);
    }
}
