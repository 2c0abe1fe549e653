using System;
using System.Collections;
using System.Drawing;

namespace Text_Viewer
{
    public class TextWrapper
    {
        /// <summary>
        /// ArrayList of lines 
        /// </summary>
        private ArrayList lines = new ArrayList();

        /// <summary>
        /// Word wraps the given text to fit within the width of the margin bounds.
        /// </summary>
        /// <param name="text">Text to be word wrapped</param>
        /// <param name="printFont">Font used to measure the text</param>
        /// <param name="graphics">Graphics used to measure the text</param>
        /// <param name="marginBounds">Bounds whose width the text
        /// should be word wrapped to</param>
        private ArrayList wordWrap(string text, Font printFont, Graphics graphics, Rectangle marginBounds)
        {
            ArrayList wrappedLines;
            string workingText = text;
            SizeF textSize;
            int wrapAt;
            char[] wrapChars = { ' ', '\t', '\r', '\n' };

            try
            {
                wrappedLines = new ArrayList();

                // Each pass takes one line off the front of the text until none is left.
                while (workingText.Length > 0)
                {
                    textSize = graphics.MeasureString(workingText, printFont);
                    if (textSize.Width > marginBounds.Width)
                    {
                        // Scans back from the longest prefix to the first one that fits the margin
                        // width.
                        for (wrapAt = workingText.Length - 1; wrapAt >= 0; wrapAt--)
                        {
                            textSize = graphics.MeasureString(workingText.Substring(0, wrapAt), printFont);

                            if (textSize.Width <= marginBounds.Width)
                            {
                                // Prefers breaking at the last blank, tab or line break at or
                                // before wrapAt. That character is dropped, so the next line does
                                // not start with it. For example, if "hello wor" fits, "hello" is
                                // output and "world" carries on.
                                int wrapAt2 = workingText.LastIndexOfAny(wrapChars, wrapAt);

                                if (wrapAt2 >= 0)
                                {
                                    wrappedLines.Add(workingText.Substring(0, wrapAt2));
                                    workingText = workingText.Substring(wrapAt2 + 1);
                                }
                                else
                                {
                                    // With no break character, the word is split exactly where it
                                    // stops fitting, but after at least one character, so that the
                                    // text always gets shorter.
                                    wrapAt = Math.Max(wrapAt, 1);
                                    wrappedLines.Add(workingText.Substring(0, wrapAt));
                                    workingText = workingText.Substring(wrapAt);
                                }
                                break;
                            }
                        }
                    }
                    else
                    {
                        wrappedLines.Add(workingText);
                        workingText = String.Empty;
                    }
                }
                return wrappedLines;
            }
            catch
            {
                // Any exception gives null instead of a partial list.
                return null;
            }
            finally
            {
                wrappedLines = null;
            }
        }
    }
}
