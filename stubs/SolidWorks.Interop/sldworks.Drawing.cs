// Stand-in for the CAD system's interop assembly (SolidWorks.Interop.sldworks), part three: drawing
// views, annotations, notes, dimensions and tables, as plain in-memory data. Only the members the
// executer (016) calls.
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>A drawing view: the model it shows, where and at what scale, and its annotations.</summary>
    public partial class View
    {
        public string Name { get; set; }
        public ModelDoc2 ReferencedDocument { get; set; }
        public string ReferencedConfiguration { get; set; }
        public int Type { get; set; } = (int)swDrawingViewTypes_e.swDrawingNamedView;
        public string Orientation { get; set; }
        public bool IsFlatPattern { get; set; }
        public double[] Position { get; set; } = new double[2];
        public double ScaleDecimal { get; set; } = 1;
        public double Angle { get; set; }
        public List<DisplayDimension> DisplayDimensions { get; } = new List<DisplayDimension>();
        public List<Note> Notes { get; } = new List<Note>();
        public List<TableAnnotation> Tables { get; } = new List<TableAnnotation>();
        public List<SketchSegment> BendLines { get; } = new List<SketchSegment>();
        internal Sheet Sheet { get; set; }

        internal View Copy() => new View { Name = Name, ReferencedDocument = ReferencedDocument, ReferencedConfiguration = ReferencedConfiguration, Type = Type, Orientation = Orientation, IsFlatPattern = IsFlatPattern, Position = (double[])Position.Clone(), ScaleDecimal = ScaleDecimal, Angle = Angle };

        public string GetName2() => Name;
        public object ScaleRatio => new[] { 1.0, ScaleDecimal == 0 ? 1 : 1 / ScaleDecimal };

        /// <summary>The view's box on the sheet: the model's box, scaled, around the position.</summary>
        public object GetOutline()
        {
            var box = Body2.Union(ReferencedDocument?.SolidBodies() ?? Enumerable.Empty<Body2>()) ?? new double[6];
            double halfWidth = (box[3] - box[0]) * ScaleDecimal / 2, halfHeight = (box[4] - box[1]) * ScaleDecimal / 2;
            return new[] { Position[0] - halfWidth, Position[1] - halfHeight, Position[0] + halfWidth, Position[1] + halfHeight };
        }

        /// <summary>From the model to the sheet: the view's scale, then its position.</summary>
        public MathTransform ModelToViewTransform => new MathTransform(new double[] { 1, 0, 0, 0, 1, 0, 0, 0, 1, Position[0], Position[1], 0, ScaleDecimal, 0, 0, 0 });

        public object GetNextView() => Sheet == null ? null : Type == (int)swDrawingViewTypes_e.swDrawingSheet ? Sheet.Views.FirstOrDefault() : Sheet.Views.SkipWhile(v => v != this).Skip(1).FirstOrDefault();

        public object GetDisplayDimensions() => Sw.Arr(DisplayDimensions);
        public int GetDisplayDimensionCount() => DisplayDimensions.Count;
        public int GetDimensionCount() => DisplayDimensions.Count;
        public int GetDimensionCount4() => DisplayDimensions.Count;
        public object GetDimensionIds4() => Sw.Arr(DisplayDimensions.Select(d => d.GetNameForSelection()));
        public object GetFirstNote() => Notes.FirstOrDefault();
        public object GetNotes() => Sw.Arr(Notes);
        public int GetNoteCount() => Notes.Count;
        public object GetBendLines() => Sw.Arr(BendLines);

        /// <summary>An assembly's components; a part shows as its own root component.</summary>
        private IEnumerable<Component2> Components() => (ReferencedDocument as AssemblyDoc)?.AllComponents()
            ?? (ReferencedDocument is PartDoc part ? new[] { (Component2)part.ConfigurationManager.ActiveConfiguration.GetRootComponent3(true) } : Enumerable.Empty<Component2>());
        public object GetVisibleComponents() => Sw.Arr(Components().Where(c => !c.IsHidden(true)));
        public int GetVisibleComponentCount() => Components().Count(c => !c.IsHidden(true));
        public object GetVisibleDrawingComponents() => Sw.Arr(Components().Where(c => !c.IsHidden(true)).Select(c => new DrawingComponent { Component = c, View = this }));

        /// <summary>The edges or vertices of the component's visible bodies (of the shown part when no component is given).</summary>
        public object GetVisibleEntities2(object component, int entityType)
        {
            var doc = (component as Component2)?.ModelDoc ?? ReferencedDocument;
            var bodies = (doc as PartDoc)?.Bodies.Where(b => b.Visible) ?? Enumerable.Empty<Body2>();
            return Sw.Arr(entityType == (int)swViewEntityType_e.swViewEntityType_Vertex ? bodies.SelectMany(b => b.Vertices).Cast<Entity>()
                : entityType == (int)swViewEntityType_e.swViewEntityType_SilhouetteEdge ? bodies.SelectMany(b => b.Edges).Where(e => e.Curve?.IsCircle() == true)
                : bodies.SelectMany(b => b.Edges));
        }

        /// <summary>A bill of materials of the shown assembly, on the view.</summary>
        public BomTableAnnotation InsertBomTable6(bool useAnchorPoint, double x, double y, int anchorType, int bomType, string configuration, string tableTemplate, bool hidden, int indentedNumbering, bool detailedCutList, bool hideLastRow, bool followAssemblyOrder)
        {
            if (!(ReferencedDocument is AssemblyDoc assembly)) return null;
            var table = BomTableAnnotation.Of(assembly.AllComponents(), bomType);
            Tables.Add(table);
            Sheet?.Drawing?.AddFeature(table.BomFeature);
            return table;
        }

        public bool LoadModel() => ReferencedDocument != null;
        public bool UpdateViewDisplayGeometry() => true;

        public bool Select2(bool append, int mark) => Sheet?.Drawing?.SelectionManager.Add(this, append, mark) ?? false;
        public bool Select(bool append) => Select2(append, 0);
    }

    public partial class DrawingComponent
    {
        public Component2 Component { get; set; }
        public View View { get; set; }
    }

    public interface IAnnotation
    {
        object GetPosition();
    }

    /// <summary>The placement of a note or dimension.</summary>
    public partial class Annotation : IAnnotation
    {
        public double[] Position { get; set; } = new double[3];
        internal ModelDoc2 Document { get; set; }
        internal object Owner { get; set; }
        public object GetPosition() => Position;
        public bool SetPosition(double x, double y, double z) { Position = new[] { x, y, z }; return true; }
        public bool Select3(bool append, SelectData data) => Document?.SelectionManager.Add(Owner ?? this, append, data?.Mark ?? 0, data?.View) ?? false;
    }

    public interface INote
    {
        object GetAnnotation();
        string GetName();
        bool SetName(string name);
        bool SetText(string text);
        bool SetTextJustification(int justification);
        bool SetTextPoint(double x, double y, double z);
        object GetTextPoint2();
        double GetHeight();
    }

    public partial class Note : INote
    {
        public Note() { Annotation = new Annotation { Owner = this }; }
        public string Name { get; set; }
        public string Text { get; set; }
        public int Justification { get; set; }
        /// <summary>Text height in metres.</summary>
        public double Height { get; set; } = 0.0035;
        public Annotation Annotation { get; }
        internal View View { get; set; }

        public object GetAnnotation() => Annotation;
        public string GetName() => Name;
        public bool SetName(string name) { Name = name; return true; }
        public bool SetText(string text) { Text = text; return true; }
        public string GetText() => Text;
        public bool SetTextJustification(int justification) { Justification = justification; return true; }
        public bool SetTextPoint(double x, double y, double z) => Annotation.SetPosition(x, y, z);
        public object GetTextPoint2() => Annotation.Position;
        public double GetHeight() => Height;
        public object GetNext() => View?.Notes.SkipWhile(n => n != this).Skip(1).FirstOrDefault();
    }

    public partial class DimensionTolerance
    {
        public int Type { get; set; }
        public double MinValue { get; set; }
        public double MaxValue { get; set; }
        public string HoleFit { get; set; } = string.Empty;
        public bool GetMinValue2(out double value) { value = MinValue; return Type != 0; }
        public bool GetMaxValue2(out double value) { value = MaxValue; return Type != 0; }
        public string GetHoleFitValue() => HoleFit;
    }

    /// <summary>A dimension's value (metres or radians), per configuration, and its tolerance.</summary>
    public partial class Dimension
    {
        public string Name { get; set; }
        public string FullName => Name;
        public double SystemValue { get; set; }
        /// <summary>1 driven, 2 driving.</summary>
        public int DrivenState { get; set; } = 2;
        public bool ReadOnly { get; set; }
        public int DimensionType { get; set; }
        public DimensionTolerance Tolerance { get; } = new DimensionTolerance();
        public Dictionary<string, double> ConfigurationValues { get; } = new Dictionary<string, double>();

        public new int GetType() => DimensionType;
        public object GetSystemValue3(int configurationOption, object configurationNames) => new[] { SystemValue };

        public int SetSystemValue3(double value, int configurationOption, object configurationNames)
        {
            if (ReadOnly || DrivenState != 2) return 1;
            SystemValue = value;
            return 0;
        }

        public object GetToleranceValues() => new[] { Tolerance.MinValue, Tolerance.MaxValue };
        public bool SetToleranceType(int type) { Tolerance.Type = type; return true; }
    }

    public partial class DisplayDimension
    {
        public DisplayDimension(Dimension dimension) { Dimension = dimension; Annotation = new Annotation { Owner = this }; }
        public Dimension Dimension { get; }
        public Annotation Annotation { get; }
        public bool HoleCallout { get; set; }
        public Dictionary<int, string> Texts { get; } = new Dictionary<int, string>();
        internal View View { get; set; }

        public object GetDimension() => Dimension;
        public object GetAnnotation() => Annotation;
        public string GetNameForSelection() => $"{Dimension.Name}@{View?.Name}";
        public bool IsHoleCallout() => HoleCallout;
        public string GetText(int part) => Texts.TryGetValue(part, out var text) ? text : string.Empty;
        public bool SetText(int part, string text) { Texts[part] = text; return true; }
        public string LowerText { get; set; } = string.Empty;
        public string GetLowerText() => LowerText;
        public bool SetLowerText(string text) { LowerText = text; return true; }
    }

    /// <summary>Cells by row and column; the last argument (include hidden) doesn't change the indexing.</summary>
    public partial class TableCells
    {
        private readonly TableAnnotation _table;
        internal TableCells(TableAnnotation table) { _table = table; }
        public string this[int row, int column, bool includeHidden = true] { get => _table.Cells[row][column]; set => _table.Cells[row][column] = value; }
    }

    public partial class TableFlags
    {
        private readonly HashSet<int> _set;
        internal TableFlags(HashSet<int> set) { _set = set; }
        public bool this[int index] { get => _set.Contains(index); set { if (value) _set.Add(index); else _set.Remove(index); } }
    }

    /// <summary>A table of text cells, with hidden rows and columns and a type per column.</summary>
    public partial class TableAnnotation
    {
        public TableAnnotation(int rows, int columns)
        {
            for (int i = 0; i < rows; i++) Cells.Add(Enumerable.Repeat(string.Empty, columns).ToList());
            ColumnTypes.AddRange(Enumerable.Repeat(0, columns));
        }

        public List<List<string>> Cells { get; } = new List<List<string>>();
        public List<int> ColumnTypes { get; } = new List<int>();
        internal HashSet<int> HiddenRows { get; } = new HashSet<int>();
        internal HashSet<int> HiddenColumns { get; } = new HashSet<int>();
        public int Type { get; set; } = (int)swTableAnnotationType_e.swTableAnnotation_General;

        public int TotalRowCount => Cells.Count;
        public int TotalColumnCount => ColumnTypes.Count;
        public int RowCount => Cells.Count - HiddenRows.Count;
        public int ColumnCount => ColumnTypes.Count - HiddenColumns.Count;
        public TableCells Text2 => new TableCells(this);
        public TableFlags RowHidden => new TableFlags(HiddenRows);
        public TableFlags ColumnHidden => new TableFlags(HiddenColumns);

        public string Text(int row, int column) => Cells[row][column];
        public string DisplayedText2(int row, int column, bool includeHidden) => Cells[row][column];
        public string GetColumnTitle2(int column, bool includeHidden) => Cells.Count > 0 ? Cells[0][column] : string.Empty;
        public int GetColumnType2(int column, bool includeHidden) => ColumnTypes[column];
        public bool SetColumnType2(int column, int type, bool includeHidden) { ColumnTypes[column] = type; return true; }

        public virtual bool InsertColumn2(int where, int index, string title, int widthStyle)
        {
            var at = where == (int)swTableItemInsertPosition_e.swTableItemInsertPosition_Before ? index : index + 1;
            ColumnTypes.Insert(at, 0);
            for (int i = 0; i < Cells.Count; i++) Cells[i].Insert(at, i == 0 ? title : string.Empty);
            return true;
        }
    }

    public partial class BomFeature : Feature
    {
        public BomTableAnnotation Table { get; internal set; }
    }

    public partial class BomTableSortData
    {
        public int[] ColumnIndex { get; set; } = { -1, -1, -1 };
        public bool[] Ascending { get; set; } = { true, true, true };
        public bool DoNotChangeItemNumber { get; set; }
        public object ItemGroups { get; set; }
    }

    public interface IBomTableAnnotation
    {
        object GetBomTableSortData();
        bool Sort(BomTableSortData sortData);
    }

    /// <summary>A bill of materials: a header row, then one row per document with its components.</summary>
    public partial class BomTableAnnotation : TableAnnotation, IBomTableAnnotation
    {
        public BomTableAnnotation(int rows, int columns) : base(rows, columns)
        {
            Type = (int)swTableAnnotationType_e.swTableAnnotation_BillOfMaterials;
            BomFeature = new BomFeature { Name = "Bill of Materials", TypeName = "BomFeat", Table = this };
        }

        public BomFeature BomFeature { get; }
        /// <summary>The components of each row; none for the header.</summary>
        public List<List<Component2>> RowComponents { get; } = new List<List<Component2>>();

        internal static BomTableAnnotation Of(IEnumerable<Component2> components, int bomType)
        {
            var groups = components.Where(c => c.ModelDoc != null && !c.IsSuppressed()
                    && (bomType != (int)swBomType_e.swBomType_PartsOnly || c.GetType() == (int)swDocumentTypes_e.swDocPART)
                    && (bomType != (int)swBomType_e.swBomType_TopLevelOnly || c.Parent == null))
                .GroupBy(c => c.ModelDoc).ToList();
            var table = new BomTableAnnotation(groups.Count + 1, 3);
            table.Cells[0] = new List<string> { "ITEM NO.", "PART NUMBER", "QTY." };
            table.RowComponents.Add(new List<Component2>());
            for (int i = 0; i < groups.Count; i++)
            {
                table.Cells[i + 1] = new List<string> { (i + 1).ToString(), Path.GetFileNameWithoutExtension(groups[i].Key.GetTitle() ?? ""), groups[i].Count().ToString() };
                table.RowComponents.Add(groups[i].ToList());
            }
            return table;
        }

        public override bool InsertColumn2(int where, int index, string title, int widthStyle) => base.InsertColumn2(where, index, title, widthStyle);

        public object GetComponents2(int row, string configuration) => row < RowComponents.Count ? Sw.Arr(RowComponents[row]) : null;

        public int GetComponentsCount2(int row, string configuration, out string itemNumber, out string partNumber)
        {
            itemNumber = Cells[row][0];
            partNumber = Cells[row].Count > 1 ? Cells[row][1] : string.Empty;
            return row < RowComponents.Count ? RowComponents[row].Count : 0;
        }

        public object GetBomTableSortData() => new BomTableSortData();

        /// <summary>Sorts the rows below the header by the first sort column.</summary>
        public bool Sort(BomTableSortData sortData)
        {
            var column = sortData.ColumnIndex.FirstOrDefault();
            if (column < 0 || column >= TotalColumnCount) return false;
            var rows = Enumerable.Range(1, Cells.Count - 1).Select(i => (cells: Cells[i], comps: RowComponents[i])).ToList();
            rows = (sortData.Ascending.FirstOrDefault() ? rows.OrderBy(r => r.cells[column]) : rows.OrderByDescending(r => r.cells[column])).ToList();
            for (int i = 0; i < rows.Count; i++)
            {
                Cells[i + 1] = rows[i].cells;
                RowComponents[i + 1] = rows[i].comps;
                if (!sortData.DoNotChangeItemNumber) Cells[i + 1][0] = (i + 1).ToString();
            }
            return true;
        }

        /// <summary>Writes the visible cells as tab-separated rows; false when the file can't be written.</summary>
        public bool SaveAsExcel(string fileName, bool includeHidden, bool includeImages)
        {
            try
            {
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(fileName)));
                File.WriteAllLines(fileName, Cells.Where((row, i) => includeHidden || !HiddenRows.Contains(i))
                    .Select(row => string.Join("\t", row.Where((cell, j) => includeHidden || !HiddenColumns.Contains(j)))));
                return true;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException) { return false; }
        }
    }
}
