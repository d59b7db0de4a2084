using SybeTia.CLib.Const;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;

namespace SybeTia.CLib.Helpers
{
	public class GeneralsBase
	{
		/// <summary>
		/// These are compile-time constants, so any assembly that uses them copies the value when
		/// it is built. Changing one means rebuilding those assemblies too.
		/// </summary>
		public const string AppName = "SybeTia";
		public const string AppVersionGroup = "2.0.*"; // Maior.Menor.Build.Revisão
		public const string AppDescription = "Automation and bidirectional communication platform for VALRITOR clients.";
		public const string AppCompany = "VALRITOR";
		public const string AppCopyright = "Copyright © 2026 VALRITOR. All rights reserved.";
		public const string AppTrademark = "SybeTia® is a registered trademark of VALRITOR.";

		/// <summary>
		/// This is set when the type is first initialised, not when the process starts. It is a
		/// writable static, so any code can overwrite it later.
		/// </summary>
		public static DateTime SYSTEM_START_TIME = DateTime.Now;
		/// <summary>
		/// Looking up a category that has no entry here throws KeyNotFoundException through the
		/// indexer. Every NotificationCategories_e member currently has an entry.
		/// </summary>
		public static readonly Dictionary<NotificationCategories_e, Color> NotificationCategoryColors = new()
		{
			{ NotificationCategories_e.WARNING, Color.LightYellow },
			{ NotificationCategories_e.MARKETING, Color.LightSteelBlue },
			{ NotificationCategories_e.MAINTANCE_EXPIRATION, Color.LightBlue },
			{ NotificationCategories_e.SYSTEM, Color.LightGray },
			{ NotificationCategories_e.NEWS, Color.LightCoral },
			{ NotificationCategories_e.ISSUES, Color.LightCyan },
		};

		/// <summary>
		/// Determines whether all keywords from the search string match a keyword from an array of possible.
		/// </summary>
		/// <remarks>This method returns <see langword="true"/> if the search string is empty.
		/// Matching is based on whether each search keyword is a substring of any keyword in the possible,
		/// not on word boundaries.</remarks>
		/// <param name="keywords">An array of possible keywords to search within.</param>
		/// <param name="search">A string containing keywords separated by spaces. All keywords in this string must be found in the array</param>
		/// <returns><see langword="true"/> if every keyword in the search string is found within at least one keyword of the
		/// array; otherwise, <see langword="false"/>.</returns>
		public static bool DoesKeywordsAllMatchSearch(string[] keywords, string search)
		{
			// Only an exactly empty search returns early. A null search throws at Split. A search
			// such as "a  b" splits into an empty word, and an empty word matches any keyword
			// because IndexOf of an empty string returns 0.
			if (search == string.Empty)
				return true;

			// Each search word must be a substring of at least one keyword, ignoring case. With
			// keywords ["Drawing","Export"], "draw exp" gives true and "draw pdf" gives false. An
			// empty keywords array makes every non-empty search false.
			return search.Split(" ").All(
				word => keywords.Any(
					target => target.IndexOf(word, StringComparison.OrdinalIgnoreCase) >= 0)
		);
		}
		/// <summary>
		/// Determines whether any keyword from the search string is present in the possible.
		/// </summary>
		/// <remarks>The search is case-insensitive and matches words within the possible. Keywords in
		/// both the possible and search strings are separated by spaces.</remarks>
		/// <param name="possibleMatchText">A string containing possible space-delimited keywords to search within. Cannot be <see langword="null"/>.</param>
		/// <param name="search">A string containing one or more space-delimited keywords to match against the possible. If empty, the
		/// method returns <see langword="true"/>.</param>
		/// <returns><see langword="true"/> if at least one keyword from the search string matches an keyword in the possible;
		/// otherwise, <see langword="false"/>.</returns>
		public static bool DoesKeywordsMatchSearch(string possibleMatchText, string search)
		{
			if (search == string.Empty)
				return true;

			// Doubled spaces leave empty keywords. They never match a non-empty word, so they do
			// not change the result.
			string[] keywords = possibleMatchText.Split(" ");
			// One matching word is enough. Against "Drawing Export", the search "pdf draw" gives
			// true.
			return search.Split(" ", StringSplitOptions.RemoveEmptyEntries).Any(
				word => keywords.Any(
					target => target.IndexOf(word, StringComparison.OrdinalIgnoreCase) >= 0)
		);
		}
		/// <summary>
		/// Determines whether all search keywords are present in the search string.
		/// </summary>
		/// <remarks>The comparison is case-insensitive and matches search keywords regardless of their
		/// order in the search string. Keywords are considered matching if any of their matches is found as a substring
		/// of any search keyword.</remarks>
		/// <param name="possibleMatchText">A string containing keywords to search, separated by spaces. Each keyword is evaluated for case-insensitive
		/// substring matching within the search string.</param>
		/// <param name="search">A string containing one or more search keywords, separated by spaces. All keywords must be present (case-
		/// insensitive) in the search string for the method to return <see langword="true"/>.</param>
		/// <returns><see langword="true"/> if every search keyword is found (case-insensitive) within any of the words in search
		/// string; otherwise, <see langword="false"/>.</returns>
		public static bool DoesKeywordsAllMatchSearch(string possibleMatchText, string search)
		{
			if (search == string.Empty)
				return true;

			// This uses the same rule as the array overload, with the keywords split out of a
			// single space-separated string.
			string[] keywords = possibleMatchText.Split(" ");
			return search.Split(" ").All(
				word => keywords.Any(
					target => target.IndexOf(word, StringComparison.OrdinalIgnoreCase) >= 0)
		);
		}
	}
}
