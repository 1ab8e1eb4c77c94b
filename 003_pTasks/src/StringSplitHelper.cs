/*
 * Counts and picks words in a string, where every character of the terminator string is a
 * separator and empty pieces from adjacent or edge separators are ignored.
 */
using System.Windows.Forms;


public static partial class StringSplitHelper
{
    public static int CountWords(string s, string terminator)
    {
        string[] ws = s.Split(terminator.ToCharArray());
        int Count = 0;
        // GetUpperBound(0) + 1 is the array length.
        for (int i = 0, val = ws.GetUpperBound(0) + 1; i < val; i++)
        {
            if (ws[i] != string.Empty)
            {
                Count++;
            }
        }
        return Count;
    }

    public static string GetWord(string s, int wordnum, string terminator)
    {
        int n = CountWords(s, terminator);
        // wordnum is 1-based: for "a,,b" with "," there are 2 words and word 2 is "b".
        if (wordnum > n)
        {
            return NoWord;
        }
        if (n == 0)
        {
            return NoWord;
        }
        string[] WordArray = s.Split(terminator.ToCharArray());
        int z = 0;
        for (int i = 0; i < WordArray.Length; i++)
        {
            if (WordArray[i] != string.Empty)
            {
                z++;
                if (z == wordnum)
                {
                    return WordArray[i];
                }
            }
        }
        // Reached when wordnum is zero or negative, since z starts counting at 1.
        return null;
    }
}
