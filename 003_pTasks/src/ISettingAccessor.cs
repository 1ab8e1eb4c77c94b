using System;

/// <summary>
/// Settings Item Interface.
/// </summary>    
public interface ISettingAccessor
{
    #region Methods
    
    /// <summary>
    /// Returns the attribute entry this accessor is bound to.
    /// </summary>
    SettingNode GetSetting();

    Object GetValue();

    /// <summary>
    /// Writes the value back into the bound settings object.
    /// </summary>
    void SetValue(Object value);
    #endregion
}
