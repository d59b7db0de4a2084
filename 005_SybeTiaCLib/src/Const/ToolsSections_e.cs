namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Define os setores do app Tools.
	/// </summary>
	public enum ToolsSections_e
	{
		All = 0,
		Favourite = 1,
		MyMacros = 2,
		/// <summary>
		/// Members without values continue from MyMacros = 2, so Management is 3 and Print is 8.
		/// Inserting a member shifts every later value.
		/// </summary>
		Management,
		ImportExport,
		Properties,
		CAM,
		Drawings,
		Print
	}
}
