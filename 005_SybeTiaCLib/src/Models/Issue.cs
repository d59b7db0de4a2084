/*
 * Support issue record tying a product, requester contacts, status and dates to a license and
 * support time entries; validation attributes bound string lengths, ForceClean marks selected
 * fields, and NotMapped members are computed or held in memory only.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace SybeTia.CLib.Models;

public class Issue
{
    [ForceClean]
    public Guid Id { get; set; } = Guid.Empty;

    [MinLength(4)]
    [MaxLength(128)]
    [ForceClean]
    public required string Title { get; set; }
    public string TaskOrTicketTitle { get; set; } = string.Empty;

    [MaxLength(256)]
    [ForceClean]
    public string RelatedProductName { get; set; } = "";
    
    [ForceClean]
    public required Const.Products_e RelatedProduct { get; set; }
    
    [ForceClean]
    public Const.IssueStatus_e Status { get; set; } = Const.IssueStatus_e.Opened;
    
    [MinLength(4)]
    [MaxLength(256)]
    public required string RequesterName { get; set; }

    [MinLength(15)]
    [MaxLength(1024)]
    [ForceClean]
    public required string Description { get; set; }

    /// <summary>
    /// Not persisted; starts at zero.
    /// </summary>
    [NotMapped]
    public decimal EvaluationScore { get; set; } = 0;

    /// <summary>
    /// A Status number with no enum name falls back to "Status Desconhecido".
    /// </summary>
    [NotMapped]
    public string StatusName => Enum.GetName(this.Status) ?? "Status Desconhecido";

    [MinLength(9)]
    [MaxLength(32)]
    public required string PhoneContact { get; set; }

    [MaxLength(256)]
    [@EmailAddress]
    public string EmailContact { get; set; }

    /// <summary>
    /// Defaults to local time at construction, not UTC.
    /// </summary>
    [ForceClean]
    public DateTime RegistryDate { get; set; } = DateTime.Now;

    /// <summary>
    /// Stays at DateTime.MinValue until a close date is assigned.
    /// </summary>
    [ForceClean]
    public DateTime ClosedDate { get; set; } = DateTime.MinValue;

    [ForceClean]
    public DateTime? ScheduledDate { get; set; }

    public List<SupportTeamTimeExecution> SupportTeamTimeExecutions { get; set; } = new List<SupportTeamTimeExecution>();

    public virtual License License { get; set; }

    public string? SolidWorksAddins { get; set; }

    public string SolidWorksVersion { get; set; }

    public string? SolidWorksProductsData { get; set; }

    /// <summary>
    /// Held separately from the persisted SolidWorksProductsData string; this class does not
    /// convert between them.
    /// </summary>
    [NotMapped]
    public List<SolidWorksProduct> SolidWorksProducts { get; set; } = new List<SolidWorksProduct>();
}
