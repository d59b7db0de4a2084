namespace SybeTia.CLib.Const
{
	/// <summary>
	/// Represents the geometric relationship between two 3D vectors.
	/// </summary>
	/// <remarks>Use this enumeration to indicate or compare how two vectors are oriented in space. The
	/// relationship is determined based on the angle and relative direction of the vectors. Possible values describe
	/// vectors that are perpendicular, parallel, or oblique (neither parallel nor perpendicular).</remarks>
	public enum MCVectorRelation_e
	{
		/// <summary>
		/// Oblique is 0, so it is the default value of this type.
		/// </summary>
		Oblique = 0,
		Parallel = 1,
		Perpendicular = 2
	}
}
