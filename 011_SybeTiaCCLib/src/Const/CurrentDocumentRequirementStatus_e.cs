/*
 * Two states a current document can be in: Rebuilded or Saved.
 */
namespace SybeTia.CCLib.Const
{
    public enum CurrentDocumentRequirementStatus_e
    {
        Rebuilded,
        Saved
    }
}
