/*
 * License for one product held by an entity, with a maintenance end date and keyword splitting for
 * search.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;

namespace SybeTia.CLib.Models;

public class License
{
    public string ID { get; set; } = Guid.NewGuid().ToString();
    public string ProductName { get; set; } = "Produto Desconhecido";
    public required Const.Products_e Product { get; set; }
    public DateTime EndDate { get; set; } = DateTime.MinValue;
    /// <summary>
    /// Whole days from local now to EndDate, rounded by Convert.ToInt32; 2.6 days left gives 3, and
    /// the MinValue default gives a large negative count.
    /// </summary>
    public int MaintanceDaysLeft => Convert.ToInt32((this.EndDate - DateTime.Now).TotalDays);
    public bool IsMaintanceActive { get; set; }
    public Entity Entity { get; set; }

    public string[] GetSearchKeywords()
    {
        // A null Entity leaves an empty first word, so the result then starts with an empty
        // string.
        return $"{Entity?.Name} {this.ProductName} {Enum.GetName(this.Product)}".Split(" ", StringSplitOptions.None);
    }
}
