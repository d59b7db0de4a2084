// Stand-in for the CAD system's interop assembly (SolidWorks.Interop.sldworks), part two: components,
// bodies and their faces, edges and vertices, selection, sketches, feature data and the math
// objects, as plain in-memory data. Only the members the executer (016) calls.
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>An instance of a document in an assembly.</summary>
    public partial class Component2
    {
        public string Name2 { get; set; }
        public string Name { get => Name2; set => Name2 = value; }
        public ModelDoc2 ModelDoc { get; set; }
        public string ReferencedConfiguration { get; set; }
        public Component2 Parent { get; set; }
        internal AssemblyDoc Assembly { get; set; }
        public List<Component2> Children { get; } = new List<Component2>();
        public int Suppression { get; set; } = (int)swComponentSuppressionState_e.swComponentFullyResolved;
        public bool Hidden { get; set; }
        public bool Virtual { get; set; }
        public int Visible { get => Hidden ? 0 : 1; set => Hidden = value == 0; }
        public object MaterialPropertyValues { get; set; }

        internal IEnumerable<Component2> AllChildren() => Children.SelectMany(c => new[] { c }.Concat(c.AllChildren()));

        public object GetChildren() => Children.Cast<object>().ToArray();
        public object GetParent() => Parent;
        /// <summary>The document, unless the component is suppressed or lightweight.</summary>
        public object GetModelDoc2() => Suppression == (int)swComponentSuppressionState_e.swComponentSuppressed || Suppression == (int)swComponentSuppressionState_e.swComponentLightweight ? null : ModelDoc;
        public object GetModelDoc() => GetModelDoc2();
        public string GetPathName() => ModelDoc?.GetPathName();
        public new int GetType() => ModelDoc?.GetType() ?? (int)swDocumentTypes_e.swDocNONE;
        public int GetSuppression2() => Suppression;
        public bool IsSuppressed() => Suppression == (int)swComponentSuppressionState_e.swComponentSuppressed;
        public bool IsHidden(bool considerSuppressed) => Hidden || (considerSuppressed && IsSuppressed());
        public bool IsVirtual() => Virtual;
        public object GetConfigurationNames() => ModelDoc?.GetConfigurationNames();
        public object FirstFeature() => ModelDoc?.FirstFeature();
        public string GetSelectByIDString() => $"{Name2}@{Path.GetFileNameWithoutExtension(Assembly?.GetTitle() ?? "")}";

        public object GetBodies3(int bodyType, out object bodiesInfo)
        {
            bodiesInfo = null;
            return (ModelDoc as PartDoc)?.GetBodies2(bodyType, false);
        }

        public bool RemoveMaterialProperty2(int configurationOption, object configurationNames) { MaterialPropertyValues = null; return true; }

        public bool Select4(bool append, SelectData data, bool showPopup) => Assembly?.SelectionManager.Add(this, append, data?.Mark ?? 0) ?? false;
    }

    public interface IBody2
    {
        bool Select2(bool append, SelectData data);
    }

    /// <summary>A body: its faces, edges, vertices and the box that holds it.</summary>
    public partial class Body2 : IBody2
    {
        public string Name { get; set; }
        public int BodyType { get; set; } = (int)swBodyType_e.swSolidBody;
        public bool Visible { get; set; } = true;
        public bool SheetMetal { get; set; }
        /// <summary>Min and max corner, x y z each.</summary>
        public double[] Box { get; set; } = new double[6];
        public List<Face2> Faces { get; } = new List<Face2>();
        public List<Edge> Edges { get; } = new List<Edge>();
        public List<Vertex> Vertices { get; } = new List<Vertex>();
        public List<Feature> Features { get; } = new List<Feature>();
        /// <summary>The faults a check finds.</summary>
        public List<string> Faults { get; } = new List<string>();
        public object MaterialPropertyValues { get; set; }
        internal ModelDoc2 Document { get; set; }

        public Face2 AddFace(Face2 face) { Faces.Add(face); face.Body = this; return face; }
        public Edge AddEdge(Edge edge) { Edges.Add(edge); edge.Body = this; return edge; }
        public Vertex AddVertex(Vertex vertex) { Vertices.Add(vertex); vertex.Body = this; return vertex; }

        internal Body2 Copy()
        {
            var copy = new Body2 { Name = Name, BodyType = BodyType, SheetMetal = SheetMetal, Box = (double[])Box.Clone() };
            foreach (var face in Faces) copy.AddFace(new Face2 { FaceId = face.FaceId, Area = face.Area, Normal = face.Normal, Planar = face.Planar });
            return copy;
        }

        internal static double[] Union(IEnumerable<Body2> bodies)
        {
            var list = bodies.ToList();
            if (list.Count == 0) return null;
            return Enumerable.Range(0, 6).Select(i => i < 3 ? list.Min(b => b.Box[i]) : list.Max(b => b.Box[i])).ToArray();
        }

        internal double Volume => (Box[3] - Box[0]) * (Box[4] - Box[1]) * (Box[5] - Box[2]);
        internal double Area => Faces.Count > 0 ? Faces.Sum(f => f.Area) : 2 * ((Box[3] - Box[0]) * (Box[4] - Box[1]) + (Box[4] - Box[1]) * (Box[5] - Box[2]) + (Box[3] - Box[0]) * (Box[5] - Box[2]));

        public object GetFaces() => Sw.Arr(Faces);
        public object GetFirstFace() => Faces.FirstOrDefault();
        public object GetEdges() => Sw.Arr(Edges);
        public object GetVertices() => Sw.Arr(Vertices);
        public object GetFeatures() => Sw.Arr(Features);
        public bool IsSheetMetal() => SheetMetal;
        public void HideBody(bool hide) => Visible = !hide;
        public FaultEntity Check3 => new FaultEntity(Faults);
        public bool RemoveMaterialProperty(int configurationOption, object configurationNames) { MaterialPropertyValues = null; return true; }
        public bool Select2(bool append, SelectData data) => Document?.SelectionManager.Add(this, append, data?.Mark ?? 0, data?.View) ?? false;
    }

    public partial class FaultEntity
    {
        private readonly List<string> _faults;
        public FaultEntity(List<string> faults) { _faults = faults; }
        public int Count => _faults.Count;
        public string GetErrorCode(int index) => _faults[index];
    }

    /// <summary>A face, edge or vertex of a body.</summary>
    public partial class Entity
    {
        public string Name { get; set; }
        internal Body2 Body { get; set; }
        public bool Select2(bool append, int mark) => Body?.Document?.SelectionManager.Add(this, append, mark) ?? false;
        /// <summary>Selects the entity in its part, or in the drawing of the view given.</summary>
        public bool Select4(bool append, SelectData data) => ((ModelDoc2)data?.View?.Sheet?.Drawing ?? Body?.Document)?.SelectionManager.Add(this, append, data?.Mark ?? 0, data?.View) ?? false;
        public object GetBody() => Body;

        /// <summary>A point of a selected object, for measuring and dimensioning.</summary>
        internal static double[] PointOf(object obj) => obj switch
        {
            SketchPoint p => new[] { p.X, p.Y, p.Z },
            Vertex v => v.Point,
            Edge e => e.Curve?.Evaluate(e.Curve.Start),
            _ => null
        };
    }

    public partial class Face2 : Entity
    {
        public int FaceId { get; set; }
        public double Area { get; set; }
        public double[] Normal { get; set; } = { 0, 0, 1 };
        public bool Planar { get; set; } = true;
        public Feature Feature { get; set; }
        /// <summary>Triangles, nine coordinates each.</summary>
        public float[] TessTriangles { get; set; } = new float[0];
        public object MaterialPropertyValues { get; set; }

        public double GetArea() => Area;
        public object GetFeature() => Feature;
        public object GetNextFace() => Body == null ? null : Body.Faces.SkipWhile(f => f != this).Skip(1).FirstOrDefault();
        public Surface GetSurface() => new Surface(this);
        public Surface IGetSurface() => GetSurface();
        public int GetFaceId() => FaceId;
        public int GetTessTriangleCount() => TessTriangles.Length / 9;
        public object GetTessTriangles(bool noConversion) => TessTriangles;
        public bool RemoveMaterialProperty2(int configurationOption, object configurationNames) { MaterialPropertyValues = null; return true; }
    }

    public partial class Surface
    {
        private readonly Face2 _face;
        internal Surface(Face2 face) { _face = face; }
        public bool IsPlane() => _face.Planar;
        /// <summary>Normal (3) and root point (3) of a plane.</summary>
        public object PlaneParams => _face.Planar ? _face.Normal.Concat(new double[3]).ToArray() : null;
    }

    public partial class Edge : Entity
    {
        public Curve Curve { get; set; }
        public Curve GetCurve() => Curve;
        public CurveParamData GetCurveParams3() => Curve == null ? null : new CurveParamData { UMinValue = Curve.Start, UMaxValue = Curve.End, StartPoint = Curve.Evaluate(Curve.Start), EndPoint = Curve.Evaluate(Curve.End) };
        public object Evaluate2(double parameter, int derivatives) => Curve?.Evaluate2(parameter, derivatives);
    }

    public partial class Vertex : Entity
    {
        public double[] Point { get; set; } = new double[3];
        public object GetPoint() => Point;
    }

    public partial class CurveParamData
    {
        public object StartPoint { get; set; }
        public object EndPoint { get; set; }
        public double UMinValue { get; set; }
        public double UMaxValue { get; set; }
    }

    /// <summary>A line (origin, unit direction) or a circle (centre, axis, radius); the parameter is length or angle.</summary>
    public partial class Curve
    {
        public double[] Origin { get; set; } = new double[3];
        public double[] Direction { get; set; } = { 1, 0, 0 };
        public double Radius { get; set; }
        public double Start { get; set; }
        public double End { get; set; } = 1;

        public static Curve Line(double[] from, double[] to)
        {
            var d = Enumerable.Range(0, 3).Select(i => to[i] - from[i]).ToArray();
            var length = Math.Sqrt(d.Sum(v => v * v));
            return new Curve { Origin = from, Direction = d.Select(v => length == 0 ? 0 : v / length).ToArray(), End = length };
        }

        public static Curve Circle(double[] centre, double[] axis, double radius) => new Curve { Origin = centre, Direction = axis, Radius = radius, End = 2 * Math.PI };

        public bool IsCircle() => Radius > 0;
        public bool IsLine() => Radius == 0;

        /// <summary>Centre, axis and radius.</summary>
        public object CircleParams => IsCircle() ? Origin.Concat(Direction).Concat(new[] { Radius }).ToArray() : null;

        /// <summary>A circle's points lie in the plane of its axis; the first in-plane direction is picked from the axis.</summary>
        internal double[] Evaluate(double t)
        {
            if (!IsCircle()) return Enumerable.Range(0, 3).Select(i => Origin[i] + t * Direction[i]).ToArray();
            var (u, v) = InPlane();
            return Enumerable.Range(0, 3).Select(i => Origin[i] + Radius * (Math.Cos(t) * u[i] + Math.Sin(t) * v[i])).ToArray();
        }

        private (double[] u, double[] v) InPlane()
        {
            var a = Direction;
            var helper = Math.Abs(a[2]) < 0.9 ? new double[] { 0, 0, 1 } : new double[] { 1, 0, 0 };
            var u = MathVector.CrossOf(helper, a);
            var length = Math.Sqrt(u.Sum(x => x * x));
            u = u.Select(x => x / length).ToArray();
            return (u, MathVector.CrossOf(a, u));
        }

        /// <summary>The point followed by its first derivative.</summary>
        public object Evaluate2(double parameter, int derivatives)
        {
            var point = Evaluate(parameter);
            if (!IsCircle()) return point.Concat(Direction).ToArray();
            var (u, v) = InPlane();
            return point.Concat(Enumerable.Range(0, 3).Select(i => Radius * (-Math.Sin(parameter) * u[i] + Math.Cos(parameter) * v[i]))).ToArray();
        }

        public bool GetEndParams(out double start, out double end, out bool isClosed, out bool isPeriodic)
        {
            start = Start; end = End; isClosed = isPeriodic = IsCircle();
            return true;
        }

        public double GetLength3(double start, double end) => Math.Abs(end - start) * (IsCircle() ? Radius : 1);
    }

    /// <summary>Makes bodies from faces.</summary>
    public partial class Modeler
    {
        public Body2 CreateSheetFromFaces(object faces)
        {
            var list = (faces as System.Collections.IEnumerable)?.OfType<Face2>().ToList();
            if (list == null || list.Count == 0) return null;
            var body = new Body2 { Name = "Surface-" + list[0].Name, BodyType = (int)swBodyType_e.swSheetBody, Box = (double[])(list[0].Body?.Box ?? new double[6]).Clone() };
            foreach (var face in list) body.AddFace(new Face2 { FaceId = face.FaceId, Area = face.Area, Normal = face.Normal, Planar = face.Planar });
            return body;
        }
    }

    public partial class SelectData
    {
        public int Mark { get; set; }
        public View View { get; set; }
    }

    /// <summary>The document's selection, in order, with each object's mark, view and component.</summary>
    public partial class SelectionMgr
    {
        private readonly ModelDoc2 _doc;
        private readonly List<(object obj, int mark, View view)> _items = new List<(object, int, View)>();
        internal SelectionMgr(ModelDoc2 doc) { _doc = doc; }

        internal List<object> Objects => _items.Select(i => i.obj).ToList();
        internal IEnumerable<View> Views => _items.Select(i => i.view ?? i.obj as View).Where(v => v != null);

        internal bool Add(object obj, bool append, int mark, View view = null)
        {
            if (!append) _items.Clear();
            _items.RemoveAll(i => i.obj == obj);
            _items.Add((obj, mark, view));
            return true;
        }

        internal bool Remove(object obj) => _items.RemoveAll(i => i.obj == obj) > 0;

        internal void Clear() => _items.Clear();

        private List<(object obj, int mark, View view)> Marked(int mark) => _items.Where(i => mark == -1 || i.mark == mark).ToList();

        private (object obj, int mark, View view) At(int index, int mark)
        {
            var items = Marked(mark);
            return index >= 1 && index <= items.Count ? items[index - 1] : default;
        }

        public SelectData CreateSelectData() => new SelectData();
        public int GetSelectedObjectCount() => _items.Count;
        public int GetSelectedObjectCount2(int mark) => Marked(mark).Count;
        public object GetSelectedObject(int index) => At(index, -1).obj;
        public object GetSelectedObject6(int index, int mark) => At(index, mark).obj;
        public View GetSelectedObjectsDrawingView2(int index, int mark) { var item = At(index, mark); return item.view ?? item.obj as View; }

        /// <summary>The component the selected object belongs to.</summary>
        public object GetSelectedObjectsComponent4(int index, int mark)
        {
            var obj = At(index, mark).obj;
            if (obj is Component2 component) return component;
            var doc = (obj as Feature)?.Document ?? (obj as Body2)?.Document ?? ((obj as Entity)?.GetBody() as Body2)?.Document;
            return doc == null || !(_doc is AssemblyDoc assembly) ? null : assembly.AllComponents().FirstOrDefault(c => c.ModelDoc == doc);
        }

        public int GetSelectedObjectType3(int index, int mark) => (int)(At(index, mark).obj switch
        {
            Sketch _ => swSelectType_e.swSelSKETCHES,
            RefPlane _ => swSelectType_e.swSelDATUMPLANES,
            Feature _ => swSelectType_e.swSelBODYFEATURES,
            TableAnnotation _ => swSelectType_e.swSelANNOTATIONTABLES,
            Face2 _ => swSelectType_e.swSelFACES,
            Edge _ => swSelectType_e.swSelEDGES,
            Vertex _ => swSelectType_e.swSelVERTICES,
            Body2 _ => swSelectType_e.swSelSOLIDBODIES,
            Component2 _ => swSelectType_e.swSelCOMPONENTS,
            View _ => swSelectType_e.swSelDRAWINGVIEWS,
            DisplayDimension _ => swSelectType_e.swSelDIMENSIONS,
            Note _ => swSelectType_e.swSelNOTES,
            Sheet _ => swSelectType_e.swSelSHEETS,
            SketchSegment _ => swSelectType_e.swSelSKETCHSEGS,
            SketchPoint _ => swSelectType_e.swSelSKETCHPOINTS,
            _ => swSelectType_e.swSelNOTHING
        });

        /// <summary>The object of the document that the name and the selection type name.</summary>
        internal object FindByName(string name, string type)
        {
            var plain = name.Split('@')[0];
            var drawing = _doc as DrawingDoc;
            var views = drawing?.Sheets.SelectMany(s => new[] { s.SheetView }.Concat(s.Views)).ToList() ?? new List<View>();
            switch (type)
            {
                case "DRAWINGVIEW": return views.FirstOrDefault(v => v.Name == plain);
                case "SHEET": return drawing?.Sheets.FirstOrDefault(s => s.Name == plain);
                case "COMPONENT": return (_doc as AssemblyDoc)?.AllComponents().FirstOrDefault(c => c.Name2 == plain || c.GetSelectByIDString() == name);
                case "DIMENSION": return views.SelectMany(v => v.DisplayDimensions).FirstOrDefault(d => d.GetNameForSelection() == name || d.Dimension.Name == plain);
                case "NOTE": return views.SelectMany(v => v.Notes).FirstOrDefault(n => n.Name == plain);
                case "SOLIDBODY": return (_doc as PartDoc)?.Bodies.FirstOrDefault(b => b.Name == plain);
                default: return _doc.AllFeatures().FirstOrDefault(f => f.Name == plain);
            }
        }
    }

    public partial class FeatureManager
    {
        private readonly ModelDoc2 _doc;
        internal FeatureManager(ModelDoc2 doc) { _doc = doc; }

        public bool EnableFeatureTree { get; set; } = true;

        public object GetFeatures(bool topLevelOnly) => Sw.Arr(topLevelOnly ? _doc.Features : _doc.AllFeatures());

        private void SetSelectedBodiesVisible(bool visible) { foreach (var body in _doc.SelectionManager.Objects.OfType<Body2>()) body.Visible = visible; }
        public void HideBodies() => SetSelectedBodiesVisible(false);
        public void ShowBodies() => SetSelectedBodiesVisible(true);

        /// <summary>A coordinate system at the selected point, with the selected lines as axes.</summary>
        public Feature InsertCoordinateSystem(bool flipX, bool flipY, bool flipZ)
        {
            var selected = _doc.SelectionManager.Objects;
            var origin = selected.Select(Entity.PointOf).FirstOrDefault(p => p != null) ?? new double[3];
            var axes = selected.OfType<SketchLine>().Select(l => l.Direction()).ToList();
            var x = axes.Count > 0 ? axes[0] : new double[] { 1, 0, 0 };
            var y = axes.Count > 1 ? axes[1] : new double[] { 0, 1, 0 };
            if (flipX) x = x.Select(v => -v).ToArray();
            if (flipY) y = y.Select(v => -v).ToArray();
            var z = MathVector.CrossOf(x, y);
            if (flipZ) z = z.Select(v => -v).ToArray();
            var transform = new MathTransform(x.Concat(y).Concat(z).Concat(origin).Concat(new double[] { 1, 0, 0, 0 }).ToArray());
            return _doc.AddFeature(new Feature { Name = "Coordinate System" + (_doc.Features.Count(f => f.TypeName == "CoordSys") + 1), TypeName = "CoordSys", Definition = new CoordinateSystemFeatureData { Transform = transform } });
        }

        /// <summary>A feature that removes the selected bodies.</summary>
        public Feature InsertDeleteBody()
        {
            var bodies = _doc.SelectionManager.Objects.OfType<Body2>().ToList();
            if (bodies.Count == 0) return null;
            var feature = new Feature { Name = "Body-Delete/Keep" + (_doc.Features.Count + 1), TypeName = "BodyDelete" };
            feature.Bodies.AddRange(bodies);
            return _doc.AddFeature(feature);
        }

        /// <summary>Makes the part a weldment: its bodies outside a cut list are grouped by geometry into cut-list folders.</summary>
        public Feature InsertWeldmentFeature()
        {
            if (_doc.AllFeatures().Any(f => f.TypeName == "WeldmentFeature")) return null;
            var feature = _doc.AddFeature(new Feature { Name = "Weldment", TypeName = "WeldmentFeature" });
            (_doc as PartDoc)?.AddCutListFolders();
            return feature;
        }

        /// <summary>Extrudes the active sketch into a body as deep as given, and closes the sketch.</summary>
        public Feature FeatureExtrusion2(bool sd, bool flip, bool dir, int t1, int t2, double d1, double d2, bool dchk1, bool dchk2, bool ddir1, bool ddir2, double dang1, double dang2, bool offsetReverse1, bool offsetReverse2, bool translateSurface1, bool translateSurface2, bool merge, bool useFeatScope, bool useAutoSelect, int t0, double startOffset, bool flipStartOffset)
        {
            var sketch = _doc.SketchManager.ActiveSketch;
            var points = sketch?.Segments.SelectMany(s => s.Points()).Concat(sketch.Points.Select(p => new[] { p.X, p.Y, p.Z })).ToList();
            if (points == null || points.Count == 0) return null;
            _doc.SketchManager.ActiveSketch = null;
            var box = Enumerable.Range(0, 6).Select(i => i < 3 ? points.Min(p => p[i]) : points.Max(p => p[i - 3])).ToArray();
            box[5] = Math.Max(box[5], box[2] + d1);
            var feature = _doc.AddFeature(new Feature { Name = "Boss-Extrude" + (_doc.Features.Count(f => f.TypeName == "Extrusion") + 1), TypeName = "Extrusion" });
            if (_doc is PartDoc part) feature.Bodies.Add(part.AddBody(new Body2 { Name = feature.Name, Box = box }));
            _doc.SelectionManager.Add(feature, false, 0);
            return feature;
        }
    }

    /// <summary>The document's equations.</summary>
    public partial class EquationMgr
    {
        public List<string> Equations { get; } = new List<string>();
        /// <summary>The indexes of the equations that don't solve.</summary>
        public HashSet<int> Broken { get; } = new HashSet<int>();
        /// <summary>-1 when the equation last read through Value doesn't solve.</summary>
        public int Status { get; internal set; }
        public int GetCount() => Equations.Count;
        public string get_Equation(int index) => Equations[index];
        public EquationValues Value => new EquationValues(this);
        public int Delete(int index)
        {
            if (index < 0 || index >= Equations.Count) return -1;
            Equations.RemoveAt(index);
            Broken.Remove(index);
            foreach (var i in Broken.Where(i => i > index).ToList()) { Broken.Remove(i); Broken.Add(i - 1); }
            return 0;
        }
    }

    public partial class EquationValues
    {
        private readonly EquationMgr _equations;
        internal EquationValues(EquationMgr equations) { _equations = equations; }
        /// <summary>The equation's value; NaN when it doesn't solve.</summary>
        public double this[int index]
        {
            get
            {
                _equations.Status = _equations.Broken.Contains(index) ? -1 : 0;
                return _equations.Broken.Contains(index) ? double.NaN : double.TryParse(_equations.Equations[index].Split('=').Last().Trim(), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out var value) ? value : double.NaN;
            }
        }
    }

    /// <summary>Mass properties of the document's solid bodies, from their boxes and the document's density.</summary>
    public partial class MassProperty2
    {
        private readonly List<Body2> _bodies;
        internal MassProperty2(ModelDoc2 doc)
        {
            _bodies = doc.SolidBodies().ToList();
            Density = doc.UserPreferenceDoubleValues.TryGetValue(7, out var density) && density > 0 ? density : 1000;
        }

        public double Density { get; }
        public double Volume => _bodies.Sum(b => b.Volume);
        public double SurfaceArea => _bodies.Sum(b => b.Area);
        public double Mass => Volume * Density;
        public object CenterOfMass
        {
            get
            {
                var volume = Volume;
                return Enumerable.Range(0, 3).Select(i => volume == 0 ? 0 : _bodies.Sum(b => b.Volume * (b.Box[i] + b.Box[i + 3]) / 2) / volume).ToArray();
            }
        }
    }

    /// <summary>Measures the selected point.</summary>
    public partial class Measure
    {
        private readonly ModelDoc2 _doc;
        internal Measure(ModelDoc2 doc) { _doc = doc; }
        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }

        public bool Calculate(object entities)
        {
            var point = _doc.SelectionManager.Objects.Select(Entity.PointOf).FirstOrDefault(p => p != null);
            if (point == null) return false;
            X = point[0]; Y = point[1]; Z = point[2];
            return true;
        }
    }

    public partial class RefPlane : Feature
    {
        public MathTransform Transform { get; set; }
    }

    public partial class CoordinateSystemFeatureData
    {
        public MathTransform Transform { get; set; }
    }

    public partial class Mate2
    {
        public int Type { get; set; }
        public int Alignment { get; set; }
    }

    public partial class MoveCopyBodyFeatureData
    {
        public int TransformType { get; set; }
        public double TransformX { get; set; }
        public double TransformY { get; set; }
        public double TransformZ { get; set; }
        public double RotationOriginX { get; set; }
        public double RotationOriginY { get; set; }
        public double RotationOriginZ { get; set; }
        public List<Mate2> Mates { get; } = new List<Mate2>();

        public Mate2 AddMate(object entities, int mateType, int alignType, double distance, double angle, out int errorStatus)
        {
            var mate = new Mate2 { Type = mateType, Alignment = alignType };
            Mates.Add(mate);
            errorStatus = 0;
            return mate;
        }
    }

    public partial class DerivedPartFeatureData { }

    public partial class WizardHoleFeatureData2
    {
        public int Type { get; set; }
        public double HoleDiameter { get; set; }
    }

    /// <summary>Whether a pattern or mirror copies the visual properties of its seed.</summary>
    public partial class PatternFeatureData { public bool PropagateVisualProperty { get; set; } }
    public partial class LinearPatternFeatureData : PatternFeatureData { }
    public partial class CircularPatternFeatureData : PatternFeatureData { }
    public partial class CurveDrivenPatternFeatureData : PatternFeatureData { }
    public partial class FillPatternFeatureData : PatternFeatureData { }
    public partial class MirrorPatternFeatureData : PatternFeatureData { }
    public partial class MirrorSolidFeatureData : PatternFeatureData { }
    public partial class SketchPatternFeatureData : PatternFeatureData { }
    public partial class TablePatternFeatureData : PatternFeatureData { }

    public partial class DocumentSpecification
    {
        public string FileName { get; set; }
        public int DocumentType { get; set; }
        public string ConfigurationName { get; set; }
        public bool DetailingMode { get; set; }
        public bool ViewOnly { get; set; }
        public bool Silent { get; set; }
        public bool ReadOnly { get; set; }
        public int Error { get; set; }
        public int Warning { get; set; }
    }

    public partial class AdvancedSaveAsOptions
    {
        public int GeometryToSave { get; set; }
        public bool PreserveGeometryReferences { get; set; }
    }

    /// <summary>PDF export settings: which sheets. The PDF has a blank page per sheet; its subject names the sheets.</summary>
    public partial class ExportPdfData
    {
        private object _sheets;
        private int _which = (int)swExportDataSheetsToExport_e.swExportData_ExportAllSheets;
        public bool ExportAs3D { get; set; }
        public bool ViewPdfAfterSaving { get; set; }

        public bool SetSheets(int which, object sheets) { _which = which; _sheets = sheets; return true; }

        /// <summary>Writes one page per sheet to export.</summary>
        internal bool Write(string path, ModelDoc2 doc)
        {
            var drawing = doc as DrawingDoc;
            var names = drawing == null ? new List<string> { doc.GetTitle() }
                : _which == (int)swExportDataSheetsToExport_e.swExportData_ExportCurrentSheet ? new List<string> { drawing.IGetCurrentSheet()?.Name }
                : _which == (int)swExportDataSheetsToExport_e.swExportData_ExportSpecifiedSheets ? (_sheets as System.Collections.IEnumerable)?.Cast<object>().Select(s => s.ToString()).ToList() ?? new List<string>()
                : drawing.Sheets.Select(s => s.Name).ToList();
            if (names.Count == 0) return false;
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(path)));
            using (var pdf = new PdfSharp.Pdf.PdfDocument())
            {
                pdf.Info.Title = doc.GetTitle();
                pdf.Info.Subject = string.Join(", ", names);
                foreach (var name in names) pdf.AddPage();
                pdf.Save(path);
            }
            return true;
        }
    }

    public partial class SketchManager
    {
        private readonly ModelDoc2 _doc;
        internal SketchManager(ModelDoc2 doc) { _doc = doc; }

        public Sketch ActiveSketch { get; internal set; }
        public bool AddToDB { get; set; }

        private void Toggle(bool is3D)
        {
            // Closing leaves the sketch selected, as the CAD system does.
            if (ActiveSketch != null) { _doc.SelectionManager.Add(ActiveSketch, false, 0); ActiveSketch = null; return; }
            var kind = is3D ? "3DProfileFeature" : "ProfileFeature";
            var sketch = new Sketch { Name = (is3D ? "3DSketch" : "Sketch") + (_doc.Features.Count(f => f.TypeName == kind) + 1), TypeName = kind, ThreeD = is3D };
            _doc.AddFeature(sketch);
            ActiveSketch = sketch;
        }

        public void Insert3DSketch(bool updateEditRebuild) => Toggle(true);
        public void InsertSketch(bool updateEditRebuild) => Toggle(false);

        private T Add<T>(T segment) where T : SketchSegment
        {
            if (ActiveSketch == null) return null;
            ActiveSketch.Segments.Add(segment);
            segment.Sketch = ActiveSketch;
            return segment;
        }

        public SketchPoint CreatePoint(double x, double y, double z)
        {
            if (ActiveSketch == null) return null;
            var point = new SketchPoint { X = x, Y = y, Z = z, Sketch = ActiveSketch };
            ActiveSketch.Points.Add(point);
            return point;
        }

        public SketchSegment CreateLine(double x1, double y1, double z1, double x2, double y2, double z2)
        {
            var start = CreatePoint(x1, y1, z1);
            return start == null ? null : Add(new SketchLine(start, CreatePoint(x2, y2, z2)));
        }

        public SketchSegment CreateCircleByRadius(double x, double y, double z, double radius)
        {
            var centre = CreatePoint(x, y, z);
            return centre == null ? null : Add(new SketchSegment { Curve = Curve.Circle(new[] { x, y, z }, new double[] { 0, 0, 1 }, radius), CentrePoint = centre });
        }

        /// <summary>The four sides of a rectangle with corners at the first three points.</summary>
        public object Create3PointCornerRectangle(double x1, double y1, double z1, double x2, double y2, double z2, double x3, double y3, double z3)
        {
            if (ActiveSketch == null) return null;
            double[] p1 = { x1, y1, z1 }, p2 = { x2, y2, z2 }, p3 = { x3, y3, z3 };
            var p4 = Enumerable.Range(0, 3).Select(i => p1[i] + p3[i] - p2[i]).ToArray();
            var corners = new[] { p1, p2, p3, p4 };
            return Enumerable.Range(0, 4).Select(i => (object)CreateLine(corners[i][0], corners[i][1], corners[i][2], corners[(i + 1) % 4][0], corners[(i + 1) % 4][1], corners[(i + 1) % 4][2])).ToArray();
        }

        /// <summary>Copies the selected edges and sketch segments into the active sketch.</summary>
        public bool SketchUseEdge3(bool chain, bool innerLoops)
        {
            var edges = _doc.SelectionManager.Objects.Select(o => (o as Edge)?.Curve ?? (o as SketchSegment)?.Curve).Where(c => c != null).ToList();
            foreach (var edge in edges) Add(new SketchSegment { Curve = edge });
            return edges.Count > 0 && ActiveSketch != null;
        }
    }

    public interface ISketch
    {
        object GetSketchSegments();
    }

    public partial class Sketch : Feature, ISketch
    {
        public bool ThreeD { get; set; }
        public List<SketchSegment> Segments { get; } = new List<SketchSegment>();
        public List<SketchPoint> Points { get; } = new List<SketchPoint>();
        public SketchRelationManager RelationManager { get; } = new SketchRelationManager();
        public bool Is3D() => ThreeD;
        public object GetSketchSegments() => Sw.Arr(Segments);
        public object GetSketchPoints2() => Sw.Arr(Points);
    }

    public partial class SketchRelationManager
    {
        public List<string> Relations { get; } = new List<string>();
        public bool DeleteAllRelations() { Relations.Clear(); return true; }
    }

    public partial class SketchPoint
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        internal Sketch Sketch { get; set; }
        public bool Select2(bool append, int mark) => Sketch?.Document?.SelectionManager.Add(this, append, mark) ?? false;
        public bool Select(bool append) => Select2(append, 0);
    }

    public partial class SketchSegment
    {
        public string Name { get; set; }
        public Curve Curve { get; set; }
        internal SketchPoint CentrePoint { get; set; }
        internal Sketch Sketch { get; set; }

        internal virtual IEnumerable<double[]> Points() => Curve == null ? Enumerable.Empty<double[]>()
            : Curve.IsCircle() ? new[] { 0, Math.PI / 2, Math.PI, 3 * Math.PI / 2 }.Select(Curve.Evaluate) : new[] { Curve.Evaluate(Curve.Start), Curve.Evaluate(Curve.End) };

        public object GetCurve() => Curve;
        public string GetName() => Name ?? (Sketch == null ? "" : $"{(Curve?.IsCircle() == true ? "Arc" : "Line")}{Sketch.Segments.IndexOf(this) + 1}");
        public object GetSketch() => Sketch;
        public new int GetType() => (int)(Curve?.IsCircle() == true ? swSketchSegmentType_e.swSketchARC : swSketchSegmentType_e.swSketchLINE);
        public bool Select2(bool append, int mark) => Sketch?.Document?.SelectionManager.Add(this, append, mark) ?? false;
        public bool Select4(bool append, SelectData data) => Sketch?.Document?.SelectionManager.Add(this, append, data?.Mark ?? 0, data?.View) ?? false;
    }

    public partial class SketchLine : SketchSegment
    {
        private readonly SketchPoint _start, _end;
        public SketchLine(SketchPoint start, SketchPoint end)
        {
            _start = start; _end = end;
            Curve = Curve.Line(new[] { start.X, start.Y, start.Z }, new[] { end.X, end.Y, end.Z });
        }
        internal double[] Direction() => Curve.Direction;
        public object GetStartPoint2() => _start;
        public object GetEndPoint2() => _end;
    }

    public partial class MathUtility
    {
        public object CreatePoint(object arrayData) => new MathPoint(((System.Collections.IEnumerable)arrayData).Cast<object>().Select(Convert.ToDouble).ToArray());
        public object CreateVector(object arrayData) => new MathVector(((System.Collections.IEnumerable)arrayData).Cast<object>().Select(Convert.ToDouble).ToArray());
        public object CreateTransform(object arrayData) => new MathTransform(((System.Collections.IEnumerable)arrayData).Cast<object>().Select(Convert.ToDouble).ToArray());
    }

    /// <summary>Rotation (9), translation (3), scale (1) and three unused values.</summary>
    public partial class MathTransform
    {
        public MathTransform(double[] data) { ArrayData = data; }
        public double[] ArrayData { get; set; }

        public static MathTransform Identity() => new MathTransform(new double[] { 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0 });

        /// <summary>The frame of the plane through three points: x along the first side, z its normal.</summary>
        internal static MathTransform FromPlane(double[] a, double[] b, double[] c)
        {
            double[] Unit(double[] v) { var l = Math.Sqrt(v.Sum(x => x * x)); return v.Select(x => l == 0 ? 0 : x / l).ToArray(); }
            var x = Unit(Enumerable.Range(0, 3).Select(i => b[i] - a[i]).ToArray());
            var z = Unit(MathVector.CrossOf(x, Enumerable.Range(0, 3).Select(i => c[i] - a[i]).ToArray()));
            var y = MathVector.CrossOf(z, x);
            return new MathTransform(x.Concat(y).Concat(z).Concat(a).Concat(new double[] { 1, 0, 0, 0 }).ToArray());
        }

        internal double[] Apply(double[] p, bool translate)
        {
            var d = ArrayData;
            return Enumerable.Range(0, 3).Select(j => d[12] * (p[0] * d[j] + p[1] * d[3 + j] + p[2] * d[6 + j]) + (translate ? d[9 + j] : 0)).ToArray();
        }
    }

    public partial class MathPoint
    {
        public MathPoint(double[] data) { ArrayData = data; }
        public double[] ArrayData { get; set; }
        public MathPoint MultiplyTransform(MathTransform transform) => new MathPoint(transform.Apply(ArrayData, true));
        public MathPoint AddVector(MathVector vector) => new MathPoint(Enumerable.Range(0, 3).Select(i => ArrayData[i] + vector.ArrayData[i]).ToArray());
    }

    public partial class MathVector
    {
        public MathVector(double[] data) { ArrayData = data; }
        public double[] ArrayData { get; set; }
        internal static double[] CrossOf(double[] a, double[] b) => new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        public MathVector Cross(MathVector other) => new MathVector(CrossOf(ArrayData, other.ArrayData));
        public double GetLength() => Math.Sqrt(ArrayData.Sum(v => v * v));
        public MathVector Normalise() { var l = GetLength(); return new MathVector(ArrayData.Select(v => l == 0 ? 0 : v / l).ToArray()); }
        public MathVector Scale(double factor) => new MathVector(ArrayData.Select(v => v * factor).ToArray());
        public MathVector MultiplyTransform(MathTransform transform) => new MathVector(transform.Apply(ArrayData, false));
    }
}
