/*
 * Marks a property to be left out of the reflection-built property trees.
 */
using System;

namespace SybeTia.Decoder.Attributes
{
    [System.AttributeUsage(System.AttributeTargets.Property)]
    public class MCDIgnorePropertyAttribute : Attribute
    {
        public MCDIgnorePropertyAttribute() { }
    }
}
