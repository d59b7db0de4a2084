/*
 * Holds a user's first and last name, marked for minimum-length validation, and derives a full
 * name from them.
 */
using System.ComponentModel.DataAnnotations;

namespace SybeTia.CLib.Models;

public class UserBase
{
    [MinLength(4)]
    public required string FirstName { get; set; }

    [MinLength(4)]
    public string LastName { get; set; } = string.Empty;

    public string FullName
    {
        // Splits both names on spaces and rejoins all pieces with single spaces, so "Ann Marie"
        // and "Lee" give "Ann Marie Lee".
        get {
            List<string> output = new();

            foreach (string i in FirstName.Split(" "))
                output.Add(i);

            foreach (string i in LastName.Split(" "))
                output.Add(i);
            
            return String.Join(" ", output);
        }
    }
}
