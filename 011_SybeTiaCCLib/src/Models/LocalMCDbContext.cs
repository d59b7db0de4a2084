/*
 * Entity Framework Core context holding the Issue table; the database provider and connection come
 * only from the options handed to the constructor.
 */
using System.Text.Json;
using Microsoft.EntityFrameworkCore;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;
using SybeTia.CLib;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Models
{
    public class LocalMCDbContext : DbContext
    {
        public DbSet<Issue> Issues { get; set; }
        public LocalMCDbContext(DbContextOptions<LocalMCDbContext> options) : base(options) { }
    }

}
