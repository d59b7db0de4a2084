/*
 * Tags a class, possibly several times, with a block target that the editor tree checks before
 * listing it as an interface implementation.
 */
using System;
using SybeTia.CCLib.Const;

namespace SybeTia.Decoder.Attributes
{
    [System.AttributeUsage(System.AttributeTargets.Class, AllowMultiple = true)]
    public class MCDExtendedClassAttribute : Attribute
    {
        public MCDAllowedSWObjectInstanceBlock_e Target { get; set; }

        public MCDExtendedClassAttribute(MCDAllowedSWObjectInstanceBlock_e target)
        {
            Target = target;
        }
    }
}
