/*
 * Translates the text of forms, controls and menu items through one shared dictionary keyed by the
 * trimmed, lowercased label. LoadTranslations fills it from the current language's file. Each
 * TranslateText call with an unknown label adds that label with an empty translation, and
 * SaveMissingTranslations later writes out those empty entries. LoadTranslations must run before
 * translating, because a label already recorded as missing blocks its line in the file from being
 * added.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.IO;
using pTasks;


public static partial class UiTranslator
{
    /// <summary>
    /// Maps a normalized label to its translation; an empty value marks a label seen without a
    /// translation.
    /// </summary>
    static readonly Dictionary<string, string> TranslationDictionary = new Dictionary<string, string>();

    public static void TranslateForm(Form frm)
    {
        TranslateMenu(frm.Menu);
        foreach (Control c in frm.Controls)
        {
            TranslateControl(c);
        }
    }

    public static void TranslateControl(Control ctrl)
    {
        // Returning here also leaves every child of the tagged control untranslated.
        if ((string)ctrl.Tag == DoNotTranslate)
        {
            return;
        }
        ctrl.Text = TranslateText(ctrl.Text);
        foreach (Control c in ctrl.Controls)
        {
            TranslateControl(c);
        }
    }

    public static void TranslateMenu(Menu m)
    {
        if (m != null && m.MenuItems != null)
        {
            foreach (MenuItem mi in m.MenuItems)
            {
                TranslateMenuItem(mi);
            }
        }
    }

    public static void TranslateMenuItem(MenuItem mi)
    {
        mi.Text = TranslateText(mi.Text);
        foreach (MenuItem mii in mi.MenuItems)
        {
            TranslateMenuItem(mii);
        }
    }

    public static string Normalize(string s)
    {
        return s.Trim().ToLower();
    }

    public static string Translate(string label)
    {
        return TranslateText(label);
    }

    public static string TranslateText(string label)
    {
        if (label == null)
        {
            return null;
        }
        if (label == string.Empty)
        {
            return label;
        }
        if (label == UntranslatableLabel)
        {
            return label;
        }
        // For example, " Done " and "done" both look up the key "done".
        if (TranslationDictionary.ContainsKey(Normalize(label)))
        {
            // With English as the interface language, the original label is returned even when a
            // translation is stored.
            if (State.Settings.InterfaceLanguage != Settings.SettingLanguage.English && TranslationDictionary[Normalize(label)] != string.Empty)
            {
                return TranslationDictionary[Normalize(label)];
            }
            return label;
        }
        // Records the label as missing so that SaveMissingTranslations lists it.
        TranslationDictionary.Add(Normalize(label), string.Empty);
        return label;
    }

    public static void SaveMissingTranslations()
    {
        var sw = File.CreateText(State.PathDirectory + TranslationMissingFile);
        foreach (string s in TranslationDictionary.Keys)
        {
            if (TranslationDictionary[s] == string.Empty)
            {
                // Each line is written as "label|", the file format with the translation left
                // blank.
                sw.WriteLine(s + Separator);
            }
        }
        sw.Close();
    }

    public static string GetTranslationFilePath()
    {
        // The language enum's name goes into the file name.
        return State.PathDirectory + TranslationFile + State.Settings.InterfaceLanguage + Extension;
    }

    public static void LoadTranslations()
    {
        if (State.Settings.InterfaceLanguage == Settings.SettingLanguage.English)
        {
            return;
        }
        if (File.Exists(GetTranslationFilePath()) == false)
        {
            return;
        }
        var sr = File.OpenText(GetTranslationFilePath());
        string s = null;
        while ((s = sr.ReadLine()) != null)
        {
            if (StringSplitHelper.CountWords(s, Separator) >= 2)
            {
                try
                {
                    // Add throws on a key that is already present and the catch swallows it, so
                    // the first entry for a label is kept.
                    TranslationDictionary.Add(StringSplitHelper.GetWord(s, 1, Separator).ToLower(), StringSplitHelper.GetWord(s, 2, Separator));
                }
                catch (Exception)
                {

                }
            }
        }
        sr.Close();
    }
}
