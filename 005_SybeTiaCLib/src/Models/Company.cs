/*
 * Models a company by name alone; creating one without setting Name will not compile.
 */
namespace SybeTia.CLib.Models
{
    public class Company
    {
        public required string Name { get; set; }
    }
}
