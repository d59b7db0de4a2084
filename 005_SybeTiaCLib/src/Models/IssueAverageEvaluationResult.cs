/*
 * Overall average evaluation with its labelled history; History starts null.
 */
using System.Collections.Generic;

namespace SybeTia.CLib.Models;

public class IssueAverageEvaluationResult
{
    public decimal Average { get; set; }
    public List<IssueAveragEvaluationHistoryItem> History { get; set; }
}
