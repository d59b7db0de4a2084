/*
 * Log entry with name, version, date, category and text; FromContent builds one with optional
 * overrides and ToString renders it as a multi-line block.
 */
namespace SybeTia.CLib.Models;

public class Log
{
    public string Name { get; set; } = "MC-GENERIC";
    /// <summary>
    /// A default Version prints as "0.0", so that is the version text unless set.
    /// </summary>
    public string Version { get; set; } = new Version().ToString();
    public DateTime Date { get; set; } = DateTime.Now;
    public Const.LogCategory_e Category { get; set; }
    public required string Value { get; set; }

    public static Log FromContent(string value, string? name, Const.LogCategory_e? category)
    {
        var log = new Log()
        {
            Value = value
        };

        // A null, empty or whitespace-only name keeps the default "MC-GENERIC".
        if (!string.IsNullOrEmpty(name) && !string.IsNullOrWhiteSpace(name))
            log.Name = name;

        // Without a category the field keeps the enum's zero value.
        if (category.HasValue)
            log.Category = category.Value;

        return log;
    }

    public override string ToString()
    {
        // Yields a tab-separated header of category, date as yyyy-MM-dd HH:mm:ss, version and
        // name, then the value inside an INFO: { } block on its own lines.
        string content =
            $"{Enum.GetName(this.Category)}\t[{this.Date.ToString("yyyy-MM-dd HH:mm:ss")}]\t(CL Version: {this.Version})\t" +
            $"{this.Name} {Environment.NewLine}" +
            $"INFO: {{ {Environment.NewLine} {this.Value}{Environment.NewLine} }}{Environment.NewLine}";

        return content;
    }
}
