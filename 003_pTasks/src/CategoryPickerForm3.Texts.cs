public sealed partial class CategoryPickerForm3
{
    /// <summary>
    /// The form's own labels; TranslateForm translates them.
    /// </summary>
    private const string AcceptMenuText = "Done";
    private const string CancelMenuText = "Cancel";
    private const string TopLabelText = "New category:";
    private const string BottomLabelText = "Or choose a category:";
}
