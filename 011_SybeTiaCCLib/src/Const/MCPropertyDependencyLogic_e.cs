/*
 * Ways to combine property dependencies: Or, And, or FilePathAllowedExtension.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCPropertyDependencyLogic_e
    {
        Undefined, Or, And
        , FilePathAllowedExtension
    }
}
