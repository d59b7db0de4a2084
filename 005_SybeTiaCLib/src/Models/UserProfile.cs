/*
 * User profile with name parts, a stored full name, an optional provider picture URL and status.
 */
using System.ComponentModel.DataAnnotations;

namespace SybeTia.CLib.Models;

public class UserProfile
{
    public Guid Id { get; set; } = Guid.Empty;

    /// <summary>
    /// The empty default fails MinLength(4) when validated, so a name of four or more characters
    /// must be set first.
    /// </summary>
    [MinLength(4)]
    public string FirstName { get; set; } = string.Empty;

    [MinLength(4)]
    public string LastName { get; set; } = string.Empty;
    public string FullName { get; set; } = string.Empty;
    public string? ProviderPictureUrl { get; set; }
    public Const.UserStatus_e Status { get; set; }
}
