using System;

namespace SybeTia.CLib.Helpers
{
	/// <summary>
	/// Provides static methods for common text manipulation tasks, such as line counting.
	/// </summary>
	/// <remarks>The TextHelper class offers utility methods that simplify frequently performed text
	/// operations, such as determining the number of line breaks. All methods are thread-safe and do not
	/// require instantiation.</remarks>
	public static class TextHelper
	{

		private static readonly string[] LineEndings = ["\r\n", "\n", "\r"];

		/// <summary>
		/// Counts the number of line breaks in the specified text using common line ending sequences.
		/// </summary>
		/// <param name="Text">The text to analyze for line breaks. Cannot be null.</param>
		/// <returns>The number of line breaks contained in the specified text. Returns 0 if the text does not contain any line
		/// breaks.</returns>
		public static int GetTextBreakLines(string Text)
		{
			// "\r\n" comes first so it counts as one break, not two. "a\r\nb\nc" gives 2, and an
			// empty string gives 0.
			return Text.Split(LineEndings, System.StringSplitOptions.None).Length - 1;
		}
	}
}
