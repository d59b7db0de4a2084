/*
 * Empty marker attribute for properties, placed on several Issue fields.
 */
using System;

namespace SybeTia.CLib.Models;

[AttributeUsage(AttributeTargets.Property)]
public class ForceClean : Attribute
{

}
