/// <summary>
/// Holds the program's user-interface texts as public instance fields, each computed once when the
/// object is constructed by passing a string through UiTranslator.Translate. The first groups take
/// their source text from StringTable by number, while the later group passes English literals
/// directly. Nothing here recomputes a field, so the values stay as they were at construction for
/// the life of the instance. A few literals begin with a space, such as " has no subject", because
/// they are meant to be appended to another text.
/// </summary>
public sealed class GuiTextStrings
{
	public string TasksTitleText = UiTranslator.Translate(StringTable.GetString(843171751));
    public string SettingsTitleText = UiTranslator.Translate(StringTable.GetString(843173567));
    public string AboutTitleText = UiTranslator.Translate(StringTable.GetString(843173610));
    public string ErrorCaption = UiTranslator.Translate(StringTable.GetString(843172059));
    public string InfoCaption = UiTranslator.Translate(StringTable.GetString(843172559));
    public string WarningCaption = UiTranslator.Translate(StringTable.GetString(843173627));
    public string NoneText = UiTranslator.Translate(StringTable.GetString(843173415));

	public string DeleteTasksText = UiTranslator.Translate(StringTable.GetString(843173131));
    public string ApplyCategoriesText = UiTranslator.Translate(StringTable.GetString(843173161));
    public string ChangeCategoriesText = UiTranslator.Translate(StringTable.GetString(843173199));
    public string ConfirmText = UiTranslator.Translate(StringTable.GetString(843171674));
    public string CancelText = UiTranslator.Translate(StringTable.GetString(843173210));
    public string HelpText = UiTranslator.Translate(StringTable.GetString(843173310));
    public string ExitText = UiTranslator.Translate(StringTable.GetString(843173297));
    public string NoButtonText = UiTranslator.Translate(StringTable.GetString(843173312));
    public string UncategorisedText = UiTranslator.Translate(StringTable.GetString(843173337));
    public string EmptyListText = UiTranslator.Translate(StringTable.GetString(843173349));
    public string HighImportanceText = UiTranslator.Translate(StringTable.GetString(843171490));
    public string LowImportanceText = UiTranslator.Translate(StringTable.GetString(843171530));


	public string MediumImportanceText = UiTranslator.Translate(StringTable.GetString(843171509));
	public string CategoryText = UiTranslator.Translate(StringTable.GetString(843172878));
	public string StatusText = UiTranslator.Translate(StringTable.GetString(843170794));
	public string DueDateText = UiTranslator.Translate(StringTable.GetString(843172545));
	public string PriorityText = UiTranslator.Translate(StringTable.GetString(843172890));
	public string StartDateText = UiTranslator.Translate(StringTable.GetString(843172902));
	public string YesButtonText = UiTranslator.Translate(StringTable.GetString(843172922));
	public string OkButtonText = UiTranslator.Translate(StringTable.GetString(843172940));
	public string ErrorText = UiTranslator.Translate(StringTable.GetString(843172957));
	public string NotFoundText = UiTranslator.Translate(StringTable.GetString(843172978));
	public string SaveText = UiTranslator.Translate(StringTable.GetString(843173019));
	public string LoadText = UiTranslator.Translate(StringTable.GetString(843173056));

	public string NotesTitleText = UiTranslator.Translate("Notes");
	public string NotesIndicatorText = UiTranslator.Translate("notes");
	public string ReminderIndicatorText = UiTranslator.Translate("reminder");
	public string MarkCompleteQuestion = UiTranslator.Translate("Mark this task as complete?");
	public string Value = UiTranslator.Translate("Value");
	public string HiddenCategories = UiTranslator.Translate("Hidden categories");
	public string ShownCategories = UiTranslator.Translate("Shown categories");
	public string RestartMessage = UiTranslator.Translate("The new language shows after a restart");
	public string RestartPersonalise = UiTranslator.Translate("Keep personalising");
	public string RestartNow = UiTranslator.Translate("Restart now");
	public string Credit = UiTranslator.Translate("Translated by the pTasks translators");
	public string Website = UiTranslator.Translate("Website");
	public string ENTER_TASK = UiTranslator.Translate("New task");
	public string EDIT_TASK = UiTranslator.Translate("Edit task");
	public string Subject = UiTranslator.Translate("Subject");
	public string IsMissing = UiTranslator.Translate(" has no subject");
	public string DueDateOnTask = UiTranslator.Translate("Due date");
	public string HasAnError = UiTranslator.Translate(" starts after it is due");
	public string SaveTask = UiTranslator.Translate("Save task");
	public string HasChanged = UiTranslator.Translate(" has changed. Save the changes?");


	public GuiTextStrings() {}
}
