/*
 * Checks UiTranslator: loading a translation file for the chosen language, translating text and
 * forms, and listing untranslated text in the missing file. It also checks the word splitting of
 * StringSplitHelper.
 */
using System.IO;
using System.Windows.Forms;
using pTasks;
using Xunit;

public class TranslationTests
{
    [Fact]
    public void ATranslationFileReplacesTheLabelsOfItsLanguage()
    {
        Fresh.Start();
        State.Settings.InterfaceLanguage = Settings.SettingLanguage.Greek;
        // Each line is source|translation, and a third field is ignored. A line without a
        // separator leaves its text untranslated.
        File.WriteAllText(UiTranslator.GetTranslationFilePath(), "Good morning|Kalimera\nGood night|Kalinychta|extra\nlonely\n");
        UiTranslator.LoadTranslations();

        // Lookup ignores surrounding spaces and case.
        Assert.Equal("Kalimera", UiTranslator.TranslateText(" good MORNING "));
        Assert.Equal("Kalinychta", UiTranslator.TranslateText("Good night"));
        Assert.Equal("lonely", UiTranslator.TranslateText("lonely"));
        Label plain = new Label { Text = "Good morning" };
        // A control tagged DoNotTranslate keeps its text.
        Label kept = new Label { Text = "Good morning", Tag = UiTranslator.DoNotTranslate };
        Form form = new Form();
        form.Controls.Add(plain);
        form.Controls.Add(kept);
        UiTranslator.TranslateForm(form);
        Assert.Equal("Kalimera", plain.Text);
        Assert.Equal("Good morning", kept.Text);

        // In English, text passes through unchanged.
        State.Settings.InterfaceLanguage = Settings.SettingLanguage.English;
        Assert.Equal("Good morning", UiTranslator.TranslateText("Good morning"));
    }

    [Fact]
    public void LabelsWithoutTranslationAreListedInTheMissingFile()
    {
        Fresh.Start();
        UiTranslator.TranslateText("Never translated");
        UiTranslator.TranslateText("-");

        UiTranslator.SaveMissingTranslations();

        string[] lines = File.ReadAllLines(State.PathDirectory + UiTranslator.TranslationMissingFile);
        // Missing text is listed in lower case, followed by the separator, and the lone dash is
        // not listed.
        Assert.Contains("never translated" + UiTranslator.Separator, lines);
        Assert.DoesNotContain("-" + UiTranslator.Separator, lines);
    }

    [Fact]
    public void WordsAreSplitOnEachSeparatorCharacter()
    {
        Assert.Equal(2, StringSplitHelper.CountWords("a;;b", ";"));
        Assert.Equal(3, StringSplitHelper.CountWords("a|b;c", "|;"));
        // Empty words between separators are skipped, and GetWord counts from 1 over the words
        // that remain. NoWord marks a position past the last word.
        Assert.Equal("b", StringSplitHelper.GetWord("|a||b|", 2, "|"));
        Assert.Equal(StringSplitHelper.NoWord, StringSplitHelper.GetWord("a|b", 3, "|"));
    }
}
