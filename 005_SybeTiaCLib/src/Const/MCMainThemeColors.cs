using System.Windows.Media;

namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Provides a centralized set of color definitions used throughout the SybeTia application interface.
	/// </summary>
	/// <remarks>All colors in this class are immutable and use hexadecimal notation. These colors serve as
	/// primary, highlight, and neutral tones for UI components, ensuring a consistent visual theme across the
	/// application. Use these definitions to maintain a unified look and feel in all custom controls and styles
	/// involving color themes.</remarks>
	public static class MCMainThemeColors
	{
		/// <summary>
		/// Each colour is parsed once when the type is initialised. A "#RRGGBB" string gives a
		/// fully opaque colour.
		/// </summary>
		public static readonly Color MainColorTheme = (Color)ColorConverter.ConvertFromString("#000000");
		public static readonly Color MainColorThemeLight = (Color)ColorConverter.ConvertFromString("#575555");
		public static readonly Color MainColorThemeLightLight = (Color)ColorConverter.ConvertFromString("#ededed");
	}
}
