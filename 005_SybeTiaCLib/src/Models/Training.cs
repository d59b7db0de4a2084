/*
 * Training entry with no members beyond those inherited from WebPost.
 */
namespace SybeTia.CLib.Models
{
    public class Training : WebPost
    {
    }
}
