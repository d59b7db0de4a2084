/*
 * Help topic tree node with keywords, title, content, nested children and a random string ID;
 * Title and Content must be set in the initializer.
 */
using System;

namespace SybeTia.CLib.Models;

public class Help
{
    public string ID { get; set; } = Guid.NewGuid().ToString();
    public string[] Keywords { get; set; } = [];
    public required string Content { get; set; } = string.Empty;
    public required string Title { get; set; } = "Undefined Title";
    public Help[] Childs { get; set; } = [];
}
