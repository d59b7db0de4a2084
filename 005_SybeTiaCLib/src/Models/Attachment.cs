/*
 * File attachment record; each instance starts with a fresh random ID.
 */
using System;

namespace SybeTia.CLib.Models;

public class Attachment
{
    public Guid ID { get; set; } = Guid.NewGuid();
    public string Title { get; set; } = string.Empty;
    public string Extension { get; set; } = string.Empty;
}
