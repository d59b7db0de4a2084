using System;

namespace SybeTia.CLib.Helpers
{
	/// <summary>
	/// Provides helper methods for converting between integers and their corresponding based-26 Excel column labels.
	/// </summary>
	/// <remarks>The class supports conversions used similarly to Excel column addressing, where the
	/// sequence progresses as "A", "B", ..., "Z", "AA", "AB", and so on. All input strings are case-insensitive and may
	/// include uppercase or lowercase letters. Methods in this class throw exceptions for invalid input, such as null,
	/// empty, or non-alphabetic strings. These helpers are useful in scenarios such as implementing Excel-like
	/// functionalities and more.</remarks>
	public static class ValueFormatterHelper
	{
		/// <summary>
		/// Converts a non-negative integer value to its corresponding based-26 follow Excel column label.
		/// </summary>
		/// <remarks>This method uses the same label sequence as Excel column headers, progressing A-Z, AA-AZ,
		/// BA-BZ, and so on.</remarks>
		/// <param name="number">The integer value to convert. Must be zero or greater.</param>
		/// <returns>A string containing the follow based-26 Excel column label for the specified value.</returns>
		/// <exception cref="ArgumentOutOfRangeException">Thrown if number is less than zero.</exception>
		public static string IntToLetters(int number)
		{
			if (number < 0)
				throw new ArgumentOutOfRangeException(nameof(number), "The number must be zero or greater.");

			string letters = string.Empty;
			do
			{
				// This is bijective base 26: subtracting 1 after each division means there is no
				// zero digit. 25 gives "Z", 26 gives "AA", and 27 gives "AB" (27%26=1 gives 'B',
				// then 27/26-1=0 gives 'A').
				int remainder = number % 26;
				char ch = (char)('A' + remainder);
				letters = ch + letters;
				number = (number / 26) - 1;
			}
			while (number >= 0);

			return letters;
		}

		/// <summary>
		/// Converts a based-26 Excel column label into its corresponding zero-based integer value.
		/// </summary>
		/// <remarks>Uppercase and lowercase letters are both supported. This method is useful for mapping
		/// spreadsheet column names to integer indices.</remarks>
		/// <param name="letters">The Excel column label to convert. Must consist only of uppercase or lowercase letters A-Z and cannot be null
		/// or empty.</param>
		/// <returns>A zero-based integer representing the position of the specified column label, where "A" returns 0, "B"
		/// returns 1, and so on.</returns>
		/// <exception cref="ArgumentException">Thrown if letters is null, empty, or contains any character outside the range A-Z.</exception>
		public static int LettersToInt(string letters)
		{
			// Whitespace-only input is rejected as well as null or empty.
			if (string.IsNullOrWhiteSpace(letters))
				throw new ArgumentException("Input cannot be null or empty.", nameof(letters));

			letters = letters.ToUpperInvariant();
			int result = 0;

			foreach (char c in letters)
			{
				if (c < 'A' || c > 'Z')
					throw new ArgumentException("Input must only contain letters A-Z.", nameof(letters));

				// This is the inverse of IntToLetters. "AB" gives 1, then 1*26+2=28, and 28-1=27.
				result = (result * 26) + (c - 'A' + 1);
			}

			return result - 1; // zero-based
		}
	}
}
