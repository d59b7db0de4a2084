/*
 * Declares no members of its own, so it carries only what LoadMessage defines.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace SybeTia.CLib.Models
{
    public class SignupRequest : LoadMessage
    {
    }
}
