/*
 * Data request naming a type and a section; Information starts as a fresh empty object, so it is
 * never null unless overwritten.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib.Const;
using System;

namespace SybeTia.CCLib.Models
{
    public class MCDataRequest
    {
        public required DataRequestType_e Type { set; get; }
        public Sections_e RelatedSection { set; get; }
        public Object Information { set; get; } = new();
    }
}
