namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Define uma ordenação para problemas (Chamados).
	/// </summary>
	/// <remarks>
	/// Esta enumeração é utilizada para ordenar problemas em ordem crescente ou decrescente. 
	/// A ordenação pode ser feita pela data de registro ou pela data de fechamento do problema.
	/// </remarks>
	public enum IssueOrderBy_e
	{
		/// <summary>
		/// Ascending orders have even values and descending orders have odd values.
		/// </summary>
		RegistryDateAsc = 0,
		RegistryDateDesc = 1,
		ClosedDateAsc = 2,
		ClosedDateDesc = 3,
	}
}
