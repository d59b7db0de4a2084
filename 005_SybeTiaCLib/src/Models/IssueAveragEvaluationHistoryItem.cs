/*
 * One labelled point in an average-evaluation history.
 */
namespace SybeTia.CLib.Models;

public class IssueAveragEvaluationHistoryItem
{
    public decimal Average { get; set; }
    public string Label { get; set; } = string.Empty;
}
