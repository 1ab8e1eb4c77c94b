public static partial class StringSplitHelper
{
    /// <summary>
    /// What GetWord returns for a word number past the last word, and for a string with no words.
    /// </summary>
    public const string NoWord = "";
}
