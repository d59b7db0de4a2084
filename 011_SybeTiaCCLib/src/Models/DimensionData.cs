/*
 * Plain data holders for a drawn dimension: DimensionData gathers its line, arc and arrow pieces
 * and the Point3D position of each text item, and the other classes are those pieces. No logic
 * lives here; callers fill and read the properties.
 */
using System.Collections.Generic;

namespace SybeTia.CCLib.Models;

public class DimensionData
{
    public int TolType { get; set; }
    public bool IsDual { get; set; }
    public bool ShowParens { get; set; }
    public double TextAngle { get; set; }

    /// <summary>
    /// These lists start empty, not null, so callers can add items directly.
    /// </summary>
    public List<LineSegment> LineSegments { get; set; } = new List<LineSegment>();
    public List<ArcSegment> ArcSegments { get; set; } = new List<ArcSegment>();
    public List<ArrowHead> ArrowHeads { get; set; } = new List<ArrowHead>();

    public Point3D Value1Pos { get; set; }
    public Point3D TolMax1Pos { get; set; }
    public Point3D TolMin1Pos { get; set; }

    /// <summary>
    /// The second-value positions are nullable, unlike the first set, so a dimension may leave them
    /// unset.
    /// </summary>
    public Point3D? Value2Pos { get; set; }
    public Point3D? TolMax2Pos { get; set; }
    public Point3D? TolMin2Pos { get; set; }

    public Point3D PrefixPos { get; set; }
    public Point3D SuffixPos { get; set; }

    public Point3D TolBox1Corner1 { get; set; }
    public Point3D TolBox1Corner2 { get; set; }
    public Point3D? TolBox2Corner1 { get; set; }
    public Point3D? TolBox2Corner2 { get; set; }

    public ArcReference? ParenArc1 { get; set; }
    public ArcReference? ParenArc2 { get; set; }

    public Point3D Callout1TextPos { get; set; }
    public Point3D Callout2TextPos { get; set; }
}

public class LineSegment
{
    public Point3D Start { get; set; }
    public Point3D End { get; set; }
}

public class ArcSegment
{
    public Point3D Center { get; set; }
    public Point3D Start { get; set; }
    public Point3D End { get; set; }
}

public class ArrowHead
{
    public Point3D Tip { get; set; }
    public Point3D Vector { get; set; }
    public double Width { get; set; }
    public double Height { get; set; }
}

public class ArcReference
{
    public Point3D Start { get; set; }
    public Point3D End { get; set; }
    public Point3D Center { get; set; }
    public Point3D Vector { get; set; }
}

/// <summary>
/// As a struct, reading it from a property yields a copy, so change a stored point by assigning a
/// whole new Point3D.
/// </summary>
public struct Point3D
{
    public double X;
    public double Y;
    public double Z;
    public Point3D(double x, double y, double z) { X = x; Y = y; Z = z; }
}
