/*
 * Marker attribute for properties holding email addresses; it carries no data.
 */
using System;

namespace SybeTia.CLib.Models;

[AttributeUsage(AttributeTargets.Property)]
public class EmailAddress : Attribute
{

}
