using System;
using System.Collections.Generic;
using System.Reflection;

/// <summary>
/// Settings Tree.
/// </summary>
public sealed class AttributeIndex
{
    #region Fields-

    /// <summary>
    /// Category List.
    /// </summary>
    /// <remarks>
    /// List of category names.
    /// </remarks>
    private List<String> categoryCollection;

    /// <summary>
    /// Categories Collection.
    /// </summary>
    /// <remarks>
    /// Dictionary indexed by category name, holding the settings items of each category.
    /// </remarks>
    public Dictionary<String, List<SettingNode>> entriesByCategory;

    /// <summary>
    /// Options Item Collection.
    /// </summary>
    /// <remarks>
    /// Options in settings to be serialised written in a list format.
    /// </remarks>
    private List<SettingNode> optionsItemCollection;
    #endregion

    #region Methods-

    /// <summary>
    /// Clear settings collections.
    /// </summary>
    public void Initialise()
    {
        // Calling this again discards everything collected earlier, so it must run before
        // LoadAttributes and BuildIndex.
        this.categoryCollection = new List<String>();
        this.optionsItemCollection = new List<SettingNode>();
        this.entriesByCategory = new Dictionary<String, List<SettingNode>>();
    }

	/// <summary>
	/// Add object members marked with a SettingNode attribute to the options collection.
	/// </summary>
	/// <param name="obj">
	/// Add options, associated with an object.
	/// </param>
	public void LoadAttributes(Object obj)
	{
        Type type = obj.GetType();
        // Only public members are returned by GetMembers, so non-public fields never become
        // settings items.
		foreach (MemberInfo memberInfo in type.GetMembers())
		{
			// get custom attribute for each MemberInfo
			object[] attributes = memberInfo.GetCustomAttributes(typeof(SettingNode), false);

			// add values
			foreach (SettingNode option in attributes)
			{
				// Every attribute found on this object is pointed at the object itself, so later
				// reads and writes go through it.
				option.Value = obj;
				// The member name overwrites any display text the attribute carried.
				option.DisplayText = memberInfo.Name;
				this.optionsItemCollection.Add(option);
			}
		}
	}

    /// <summary>
    /// Group the collected settings items by their categories.
    /// </summary>
    /// <remarks>
    /// Each collected attribute is added to the list of its category; new categories are created as needed.
    /// </remarks>
    public void BuildIndex()
    {
        foreach (SettingNode option in this.optionsItemCollection)
        {
            // The first item seen for a group key creates that group; later items with the same
            // key append to it, keeping declaration order within a group.
            if (!this.entriesByCategory.ContainsKey(option.GroupKey))
            {
                this.categoryCollection.Add(option.GroupKey);
                this.entriesByCategory.Add(option.GroupKey, new List<SettingNode>());
            }
            this.entriesByCategory[option.GroupKey].Add(option);
        }
        // Sorting affects only the name list; the dictionary's own key order is unchanged.
        this.categoryCollection.Sort();
	}

    #endregion

}
