public static partial class UiTranslator
{
    /// <summary>
    /// Tag of a control that is left untranslated together with its children.
    /// </summary>
    public const string DoNotTranslate = "DoNotTranslate";

    /// <summary>
    /// A menu item with this text is drawn as a separator line, so it is never translated.
    /// </summary>
    public const string UntranslatableLabel = "-";

    /// <summary>
    /// File names, appended to the program folder: the translation of a language is
    /// Translation_{language}.txt, and the labels still missing a translation go to
    /// TranslationMissing.txt.
    /// </summary>
    public const string TranslationFile = @"\Translation_";
    public const string TranslationMissingFile = @"\TranslationMissing.txt";
    public const string Extension = ".txt";

    /// <summary>
    /// Splits a line of a translation file into the label and its translation.
    /// </summary>
    public const string Separator = "|";
}
