/*
 * Text helpers for the UI: one shortens a title at word boundaries and adds an ellipsis, the other
 * builds a file-dialog filter string with localized labels.
 */
using Microsoft.Win32;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using SybeTia.CCLib.Const;
using Control = System.Windows.Forms.Control;

namespace SybeTia.CCLib.Helpers
{
    public static class TextUtil
    {
        /// <summary>
        /// Returns text unchanged when it fits; otherwise it keeps whole words up to maxLength - 3
        /// and appends "...". When more than three characters of room remain, it fills them with
        /// the start of the next word. With maxLength 20, "Hi extraordinarily long" becomes "Hi
        /// extraordinaril..." (20 chars). "Hello wonderful world of code" becomes "Hello
        /// wonderful..." because only two characters of room were left. Null gives "".
        /// </summary>
        public static string BeautifyTextTitle(string text, int maxLength = 20)
        {
            if (text == null) return string.Empty;

            if (text.Length <= maxLength) return text;

            string vText = string.Empty;

            var arrayText = text.Split(" ");

            maxLength -= 3;

            foreach (var item in arrayText)
            {
                if (vText.Length + item.Length + 1 <= maxLength)
                {
                    if (vText.Length == 0)
                        vText = item;
                    else
                        vText += " " + item;
                }
                else
                {
                    if (maxLength - vText.Length > 3)
                    {
                        vText += " ";

                        var i = 0;

                        while (vText.Length < maxLength)
                        {
                            vText += item[i];
                            i++;
                        }
                    }
                    vText += "...";
                    return vText;
                }
            }

            return vText;
        }

        /// <summary>
        /// Joins one "label .ext (*.ext) | *.ext" pair per extension, adding a leading dot when
        /// absent, so ["pdf"] gives "&lt;label&gt; .pdf (*.pdf) | *.pdf". An empty list returns the
        /// all-files filter.
        /// </summary>
        public static string GetSelectFilePathFilter(List<string> extensions)
        {
            string filter = "All files(*.*) | *.*";

            if (extensions.Count > 0)
            {
                filter = string.Empty;

                var count = 0;
                foreach (var fileExt in extensions)
                {
                    var ext = fileExt;

                    if (!ext.StartsWith("."))
                    {
                        ext = "." + ext;
                    }

                    filter += $"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.FILE_TITLE} {ext} (*{ext}) | *{ext}";

                    // The separator is added only between entries, so the string never ends with a
                    // trailing " | ".
                    if (count < extensions.Count - 1)
                    {
                        filter += " | ";
                    }

                    count++;
                }
            }

            return filter;
        }
        
    }
}
