/*
 * Defines an assembly-level attribute, allowed once per assembly, that keeps the flag given to its
 * constructor and a separate enabled flag that starts true and SetEnabled can change.
 */
using System;
using System.Runtime.InteropServices;

[ComVisible(true)]
[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false, Inherited = false)]
internal sealed class ToggleAttribute : Attribute
{
    private bool isEditorMethod;
    private bool isApplicableForInit;

    public ToggleAttribute(bool isEditorMethod)
    {
        this.isEditorMethod = isEditorMethod;
        this.isApplicableForInit = true;
    }

    public bool GetFlagValue()
    {
        return this.isEditorMethod;
    }

    public bool IsEnabled()
    {
        return this.isApplicableForInit;
    }

    public void SetEnabled(bool value)
    {
        this.isApplicableForInit = value;
    }
}
