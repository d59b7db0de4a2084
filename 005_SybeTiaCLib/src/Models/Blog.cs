/*
 * Blog post type that declares no members beyond WebPost's.
 */
namespace SybeTia.CLib.Models;

public class Blog : WebPost
{
}
