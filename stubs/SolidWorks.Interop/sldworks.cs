// Stand-in for the CAD system's interop assembly (SolidWorks.Interop.sldworks): a plain in-memory
// model of documents, configurations, custom properties and features, holding only the members
// this project calls, so that its code runs and its results can be seen. Not the CAD system.
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>The application: the open documents and the active one.</summary>
    public partial class SldWorks
    {
        public List<ModelDoc2> Documents { get; } = new List<ModelDoc2>();
        public object ActiveDoc { get => _activeDoc; set { if (_activeDoc == value) return; _activeDoc = value; OnActiveDocChanged(); } }
        public Dictionary<string, object> AddIns { get; } = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<int, int> UserPreferenceIntegerValues { get; } = new Dictionary<int, int>();
        public Dictionary<int, bool> UserPreferenceToggles { get; } = new Dictionary<int, bool>();

        public string RevisionNumber() => "33.1.0";

        public void GetBuildNumbers2(out string baseVersion, out string currentVersion, out string hotFixes)
        {
            baseVersion = "33.0.0"; currentVersion = RevisionNumber(); hotFixes = string.Empty;
        }

        public int GetCurrentLicenseType() => 0;

        public int Get3DExperienceState() => 0;

        public object GetAddInObject(string clsid) => AddIns.TryGetValue(clsid.Trim('{', '}'), out var addin) ? addin : null;

        public int GetUserPreferenceIntegerValue(int preference) => UserPreferenceIntegerValues.TryGetValue(preference, out var value) ? value : 0;

        public bool SetUserPreferenceIntegerValue(int preference, int value) { UserPreferenceIntegerValues[preference] = value; return true; }

        public bool SetUserPreferenceToggle(int preference, bool value) { UserPreferenceToggles[preference] = value; return true; }

        /// <summary>Adds a document to the session and makes it active.</summary>
        public ModelDoc2 AddDocument(ModelDoc2 doc)
        {
            if (!Documents.Contains(doc)) Documents.Add(doc);
            doc.App = this;
            ActiveDoc = doc;
            return doc;
        }

        /// <summary>An open document whose path or title is the given name.</summary>
        internal ModelDoc2 Find(string name) => Documents.FirstOrDefault(d =>
            string.Equals(d.GetPathName(), name, StringComparison.OrdinalIgnoreCase) || string.Equals(d.GetTitle(), name, StringComparison.OrdinalIgnoreCase)
            || (!string.IsNullOrEmpty(d.GetPathName()) && string.Equals(Path.GetFileNameWithoutExtension(d.GetPathName()), name, StringComparison.OrdinalIgnoreCase)));

        public object GetDocuments() => Sw.Arr(Documents);

        public object GetOpenDocumentByName(string name) => Find(name);

        /// <summary>The open document of that path, else the file opened as a new document of the type.</summary>
        public ModelDoc2 OpenDoc6(string fileName, int type, int options, string configuration, ref int errors, ref int warnings)
        {
            var doc = Find(fileName);
            var opened = doc == null;
            if (doc == null)
            {
                if (!File.Exists(fileName)) { errors = 2; return null; }
                doc = ModelDoc2.Read((swDocumentTypes_e)type, fileName);
            }
            errors = 0;
            AddDocument(doc);
            if (opened) NotifyFileOpened(doc, fileName);
            if (!string.IsNullOrEmpty(configuration)) doc.ShowConfiguration2(configuration);
            return doc;
        }

        public ModelDoc2 OpenDocSilent(string fileName, int type, ref int errors)
        {
            int warnings = 0;
            return OpenDoc6(fileName, type, (int)swOpenDocOptions_e.swOpenDocOptions_Silent, "", ref errors, ref warnings);
        }

        public DocumentSpecification GetOpenDocSpec(string fileName) => new DocumentSpecification { FileName = fileName, DocumentType = (int)ModelDoc2.TypeOf(fileName) };

        public ModelDoc2 OpenDoc7(DocumentSpecification spec)
        {
            int errors = 0, warnings = 0;
            var doc = OpenDoc6(spec.FileName, spec.DocumentType, 0, spec.ConfigurationName, ref errors, ref warnings);
            spec.Error = errors;
            if (doc != null) doc.ViewOnly = spec.ViewOnly || spec.DetailingMode;
            return doc;
        }

        public ModelDoc2 ActivateDoc3(string name, bool useUserPreferences, int option, ref int errors)
        {
            var doc = Find(name);
            errors = doc == null ? 1 : 0;
            if (doc != null) ActiveDoc = doc;
            return doc;
        }

        public ModelDoc2 ActivateDoc(string name) { int errors = 0; return ActivateDoc3(name, false, 0, ref errors); }

        public void CloseDoc(string name)
        {
            var doc = Find(name);
            if (doc == null) return;
            Documents.Remove(doc);
            if (ActiveDoc == doc) ActiveDoc = Documents.LastOrDefault();
            NotifyFileClosed(doc, name);
        }

        public void QuitDoc(string name) => CloseDoc(name);

        /// <summary>A new unsaved document, of the type the template's extension names.</summary>
        public ModelDoc2 NewDocument(string templateName, int paperSize, double width, double height)
        {
            var ext = Path.GetExtension(templateName ?? "").ToLowerInvariant();
            var type = ext == ".asmdot" ? swDocumentTypes_e.swDocASSEMBLY : ext == ".drwdot" ? swDocumentTypes_e.swDocDRAWING : swDocumentTypes_e.swDocPART;
            var doc = ModelDoc2.Create(type, "");
            doc.Title = (type == swDocumentTypes_e.swDocPART ? "Part" : type == swDocumentTypes_e.swDocASSEMBLY ? "Assem" : "Draw") + (Documents.Count + 1);
            if (doc is DrawingDoc drawing) drawing.Sheets.Add(new Sheet { Name = "Sheet1" });
            AddDocument(doc);
            NotifyFileNew(doc, templateName);
            return doc;
        }

        public ModelDoc2 INewDocument2(string templateName, int paperSize, double width, double height) => NewDocument(templateName, paperSize, width, height);

        /// <summary>Name and path of each document that the document at the path references, open or as saved by this stand-in.</summary>
        public object GetDocumentDependencies2(string document, bool traverseFlag, bool searchFlag, bool addReadOnlyInfo)
        {
            var doc = Find(document);
            if (doc == null && File.Exists(document))
                return Sw.Arr(File.ReadAllLines(document).Where(l => l.StartsWith("reference ")).Select(l => l.Substring(10)).SelectMany(p => new[] { Path.GetFileName(p), p }));
            if (doc == null) return null;
            var refs = doc.References().Where(r => r != null).Distinct().ToList();
            return refs.Count == 0 ? null : refs.SelectMany(r => new[] { r.GetTitle(), r.GetPathName() }).ToArray();
        }

        public object GetExportFileData(int fileType) => fileType == (int)swExportDataFileType_e.swExportPdfData ? new ExportPdfData() : null;

        public MathUtility GetMathUtility() => new MathUtility();

        public MathUtility IGetMathUtility() => new MathUtility();

        public Modeler GetModeler() => new Modeler();

        /// <summary>Shows the message; the answer is the button pressed.</summary>
        public int SendMsgToUser2(string message, int icon, int buttons)
        {
            var result = System.Windows.Forms.MessageBox.Show(message, "", buttons == (int)swMessageBoxBtn_e.swMbYesNo ? System.Windows.Forms.MessageBoxButtons.YesNo : System.Windows.Forms.MessageBoxButtons.OK);
            return (int)(result == System.Windows.Forms.DialogResult.Yes ? swMessageBoxResult_e.swMbHitYes : result == System.Windows.Forms.DialogResult.No ? swMessageBoxResult_e.swMbHitNo : swMessageBoxResult_e.swMbHitOk);
        }
    }

    /// <summary>Helpers of the stand-in: arrays come back as the CAD system gives them, Nothing when empty.</summary>
    internal static partial class Sw
    {
        public static object[] Arr<T>(IEnumerable<T> items) { var a = items.Cast<object>().ToArray(); return a.Length == 0 ? null : a; }
    }

    /// <summary>A document: path, title, type, configurations, custom properties and features.</summary>
    public partial class ModelDoc2
    {
        private readonly swDocumentTypes_e _type;
        private readonly List<Action> _undo = new List<Action>();
        internal static List<object> Clipboard { get; } = new List<object>();

        public ModelDoc2(swDocumentTypes_e type, string pathName)
        {
            _type = type;
            PathName = pathName;
            ConfigurationManager = new ConfigurationManager(this);
            Extension = new ModelDocExtension(this);
            FeatureManager = new FeatureManager(this);
            SketchManager = new SketchManager(this);
            SelectionManager = new SelectionMgr(this);
            // A drawing has no configurations.
            if (type != swDocumentTypes_e.swDocDRAWING) ConfigurationManager.AddConfiguration("Default");
        }

        internal static swDocumentTypes_e TypeOf(string path)
        {
            var ext = Path.GetExtension(path ?? "").ToUpperInvariant();
            return ext == ".SLDASM" ? swDocumentTypes_e.swDocASSEMBLY : ext == ".SLDDRW" ? swDocumentTypes_e.swDocDRAWING : swDocumentTypes_e.swDocPART;
        }

        internal static ModelDoc2 Create(swDocumentTypes_e type, string path) =>
            type == swDocumentTypes_e.swDocASSEMBLY ? new AssemblyDoc(path) : type == swDocumentTypes_e.swDocDRAWING ? new DrawingDoc(path) : new PartDoc(path);

        internal SldWorks App { get; set; }
        public string PathName { get; set; }
        /// <summary>The title of a document never saved.</summary>
        public string Title { get; set; }
        public ConfigurationManager ConfigurationManager { get; }
        public ModelDocExtension Extension { get; }
        public FeatureManager FeatureManager { get; }
        public SketchManager SketchManager { get; }
        public SelectionMgr SelectionManager { get; }
        public EquationMgr EquationMgr { get; } = new EquationMgr();
        public List<Feature> Features { get; } = new List<Feature>();
        public List<Annotation> Annotations { get; } = new List<Annotation>();
        public bool Visible { get; set; } = true;
        public int LengthUnit { get; set; } = (int)swLengthUnit_e.swMM;
        /// <summary>Colour (red, green, blue, 0 to 1), ambient, diffuse, specular, shininess, transparency, emission.</summary>
        public object MaterialPropertyValues { get; set; } = new double[] { 0.75, 0.75, 0.75, 1, 1, 0.5, 0.4, 0, 0 };
        public bool ViewOnly { get; set; }
        public bool SaveFlag { get; private set; }
        public string NamedView { get; private set; }
        public Dictionary<int, double> UserPreferenceDoubleValues { get; } = new Dictionary<int, double>();
        public Dictionary<int, int> UserPreferenceIntegerValues { get; } = new Dictionary<int, int>();
        public Dictionary<int, string> UserPreferenceStringValues { get; } = new Dictionary<int, string>();
        public Dictionary<int, bool> UserPreferenceToggles { get; } = new Dictionary<int, bool>();
        /// <summary>Line colour, style and width for the sketch entities added next.</summary>
        public int LineColor { get; private set; }
        public string LineStyle { get; private set; }
        public int LineWidth { get; private set; }
        public bool DisplayWhenAdded { get; private set; } = true;

        public string GetPathName() => PathName;

        public string GetTitle() => string.IsNullOrEmpty(PathName) ? Title : Path.GetFileName(PathName);

        public new int GetType() => (int)_type;

        public object FirstFeature() => Features.FirstOrDefault();

        public int GetFeatureCount() => Features.Count;

        public object GetActiveConfiguration() => ConfigurationManager.ActiveConfiguration;

        public object GetConfigurationNames() => ConfigurationManager.Configurations.Select(c => c.Name).ToArray();

        public object GetConfigurationByName(string name) => ConfigurationManager.Configurations.FirstOrDefault(c => c.Name == name);

        public bool ShowConfiguration2(string name)
        {
            var configuration = ConfigurationManager.Configurations.FirstOrDefault(c => c.Name == name);
            if (configuration == null) return false;
            ConfigurationManager.ActiveConfiguration = configuration;
            return true;
        }

        /// <summary>A new configuration, made active; Nothing when the name is taken.</summary>
        public Configuration AddConfiguration3(string name, string comment, string alternateName, int options)
        {
            if (ConfigurationManager.Configurations.Any(c => c.Name == name)) return null;
            var configuration = ConfigurationManager.AddConfiguration(name);
            ConfigurationManager.ActiveConfiguration = configuration;
            return configuration;
        }

        /// <summary>Deletes a configuration other than the active one.</summary>
        public bool DeleteConfiguration2(string name)
        {
            var configuration = ConfigurationManager.Configurations.FirstOrDefault(c => c.Name == name);
            return configuration != null && configuration != ConfigurationManager.ActiveConfiguration && ConfigurationManager.Configurations.Remove(configuration);
        }

        public bool DeleteCustomInfo2(string configuration, string name) => Extension.CustomPropertyManager(configuration).Delete2(name) == 0;

        public Feature AddFeature(Feature feature)
        {
            if (Features.Count > 0) Features[Features.Count - 1].Next = feature;
            Features.Add(feature);
            feature.Document = this;
            _undo.Add(() => RemoveFeature(feature));
            return feature;
        }

        internal void RemoveFeature(Feature feature)
        {
            var list = feature.Parent?.SubFeatures ?? Features;
            var index = list.IndexOf(feature);
            if (index < 0) return;
            if (index > 0) list[index - 1].Next = index + 1 < list.Count ? list[index + 1] : null;
            list.RemoveAt(index);
        }

        /// <summary>Every feature of the tree, folders' contents included.</summary>
        internal IEnumerable<Feature> AllFeatures() => Features.SelectMany(f => new[] { f }.Concat(f.AllSubFeatures()));

        internal virtual IEnumerable<ModelDoc2> References() => Enumerable.Empty<ModelDoc2>();

        internal virtual IEnumerable<Body2> SolidBodies() => Enumerable.Empty<Body2>();

        public EquationMgr GetEquationMgr() => EquationMgr;

        public string GetEntityName(object entity) => entity is Feature feature ? feature.Name : entity is Entity e ? e.Name : string.Empty;

        public bool IsOpenedViewOnly() => ViewOnly;

        public void SetSaveFlag() => SaveFlag = true;

        public void ClearSelection() => SelectionManager.Clear();

        public void ClearSelection2(bool all) => SelectionManager.Clear();

        /// <summary>Hides or shows the selected features of a kind; an assembly's selection holds the features of its components selected through it.</summary>
        private void SetSelectedVisible(Func<Feature, bool> kind, bool visible)
        {
            var docs = new[] { this }.Concat((this as AssemblyDoc)?.AllComponents().Select(c => c.ModelDoc).Where(d => d != null).Distinct() ?? Enumerable.Empty<ModelDoc2>());
            foreach (var feature in docs.SelectMany(d => d.SelectionManager.Objects).OfType<Feature>().Where(kind))
                feature.Visible = (int)(visible ? swVisibilityState_e.swVisibilityStateShown : swVisibilityState_e.swVisibilityStateHide);
        }

        public void BlankRefGeom() => SetSelectedVisible(f => !(f is Sketch), false);
        public void UnBlankRefGeom() => SetSelectedVisible(f => !(f is Sketch), true);
        public void BlankSketch() => SetSelectedVisible(f => f is Sketch, false);
        public void UnblankSketch() => SetSelectedVisible(f => f is Sketch, true);

        /// <summary>Deletes the selected objects from the document.</summary>
        public bool DeleteSelection(bool confirm)
        {
            var selected = SelectionManager.Objects.ToList();
            foreach (var obj in selected)
            {
                switch (obj)
                {
                    case BomFeature bom: RemoveFeature(bom); (this as DrawingDoc)?.Sheets.ForEach(s => s.Views.Concat(new[] { s.SheetView }).ToList().ForEach(v => v.Tables.Remove(bom.Table))); break;
                    case Feature feature: RemoveFeature(feature); break;
                    case Component2 component: (component.Parent?.Children ?? (this as AssemblyDoc)?.Components)?.Remove(component); break;
                    case View view: view.Sheet?.Views.Remove(view); break;
                    case Sheet sheet: (this as DrawingDoc)?.Sheets.Remove(sheet); break;
                    case Body2 body: (this as PartDoc)?.Bodies.Remove(body); break;
                    case Annotation annotation: Annotations.Remove(annotation); break;
                }
            }
            SelectionManager.Clear();
            return selected.Count > 0;
        }

        public bool EditDelete() => DeleteSelection(false);

        private void SetSelectedSuppression(bool suppressed)
        {
            var configuration = ConfigurationManager.ActiveConfiguration?.Name;
            foreach (var feature in SelectionManager.Objects.OfType<Feature>())
                if (suppressed) feature.SuppressedIn.Add(configuration); else feature.SuppressedIn.Remove(configuration);
            foreach (var component in SelectionManager.Objects.OfType<Component2>())
                component.Suppression = (int)(suppressed ? swComponentSuppressionState_e.swComponentSuppressed : swComponentSuppressionState_e.swComponentFullyResolved);
        }

        public bool EditSuppress2() { SetSelectedSuppression(true); return SelectionManager.Objects.Count > 0; }
        public bool EditUnsuppress2() { SetSelectedSuppression(false); return SelectionManager.Objects.Count > 0; }

        /// <summary>The in-memory model has nothing to recompute.</summary>
        public bool EditRebuild3() => true;
        public bool ForceRebuild3(bool topOnly) => true;

        /// <summary>Takes back the last additions.</summary>
        public void EditUndo2(int steps)
        {
            for (int i = 0; i < steps && _undo.Count > 0; i++)
            {
                _undo[_undo.Count - 1]();
                _undo.RemoveAt(_undo.Count - 1);
            }
        }

        internal void AddUndo(Action undo) => _undo.Add(undo);

        public void EditCopy() { Clipboard.Clear(); Clipboard.AddRange(SelectionManager.Objects); }

        public void EditCut() { EditCopy(); DeleteSelection(false); }

        /// <summary>Pastes copied drawing views into the current sheet.</summary>
        public void Paste()
        {
            var sheet = (this as DrawingDoc)?.GetCurrentSheet() as Sheet;
            if (sheet == null) return;
            foreach (var view in Clipboard.OfType<View>()) sheet.AddView(view.Copy());
        }

        /// <summary>The mass properties of the solid bodies: centre of mass (3), volume, area, mass and moments (6); none without bodies.</summary>
        public object GetMassProperties()
        {
            var mass = Extension.CreateMassProperty2();
            if (!SolidBodies().Any()) return new double[0];
            var c = (double[])mass.CenterOfMass;
            return new[] { c[0], c[1], c[2], mass.Volume, mass.SurfaceArea, mass.Mass, 0, 0, 0, 0, 0, 0 };
        }

        public double GetUserPreferenceDoubleValue(int preference) => UserPreferenceDoubleValues.TryGetValue(preference, out var value) ? value : 0;
        public bool SetUserPreferenceStringValue(int preference, string value) { UserPreferenceStringValues[preference] = value; return true; }
        public bool SetUserPreferenceToggle(int preference, bool value) { UserPreferenceToggles[preference] = value; return true; }

        public void GraphicsRedraw2() { foreach (var view in ModelViews) view.Repaint(); }
        public void ViewZoomtofit2() { }
        public void ShowNamedView2(string name, int id) => NamedView = name;
        public bool SetDisplayWhenAdded(bool display) { var previous = DisplayWhenAdded; DisplayWhenAdded = display; return previous; }
        public void SetLineColor(int color) => LineColor = color;
        public void SetLineStyle(string style) => LineStyle = style;
        public void SetLineWidth(int width) => LineWidth = width;

        public void Insert3DSketch2(bool updateEditRebuild) => SketchManager.Insert3DSketch(updateEditRebuild);

        public SketchPoint CreatePoint2(double x, double y, double z) => SketchManager.CreatePoint(x, y, z);

        /// <summary>Adds a relation between the selected sketch entities to the active sketch.</summary>
        public void SketchAddConstraints(string relation) => SketchManager.ActiveSketch?.RelationManager.Relations.Add(relation);

        /// <summary>A plane through the three selected points.</summary>
        public object CreatePlaneThru3Points3(bool flip)
        {
            var points = SelectionManager.Objects.OfType<SketchPoint>().Select(p => new[] { p.X, p.Y, p.Z }).ToList();
            if (points.Count < 3) return null;
            var plane = new RefPlane { Name = "Plane" + (Features.Count + 1), TypeName = "RefPlane" };
            plane.Transform = MathTransform.FromPlane(points[0], points[1], points[2]);
            AddFeature(plane);
            return plane;
        }

        /// <summary>A coordinate system at the selected point, with the selected lines as axes.</summary>
        public bool InsertCoordinateSystem(bool flipX, bool flipY, bool flipZ) => FeatureManager.InsertCoordinateSystem(flipX, flipY, flipZ) != null;

        /// <summary>A note in the active drawing view, else in the document.</summary>
        public Note InsertNote(string text)
        {
            var note = new Note { Text = text };
            note.Annotation.Document = this;
            var view = (this as DrawingDoc)?.ActiveDrawingView ?? ((this as DrawingDoc)?.GetCurrentSheet() as Sheet)?.SheetView;
            if (view != null) { view.Notes.Add(note); note.View = view; }
            else Annotations.Add(note.Annotation);
            return note;
        }

        /// <summary>A dimension of the selected entities, placed at the point.</summary>
        public DisplayDimension AddDimension2(double x, double y, double z) => AddDimension(x, y, z, 0);
        public DisplayDimension AddHorizontalDimension2(double x, double y, double z) => AddDimension(x, y, z, 1);
        public DisplayDimension AddVerticalDimension2(double x, double y, double z) => AddDimension(x, y, z, 2);

        private DisplayDimension AddDimension(double x, double y, double z, int direction)
        {
            var points = SelectionManager.Objects.Select(Entity.PointOf).Where(p => p != null).ToList();
            if (points.Count == 0) return null;
            double Span(int axis) => points.Max(p => p[axis]) - points.Min(p => p[axis]);
            var value = direction == 1 ? Span(0) : direction == 2 ? Span(1) : Math.Sqrt(Span(0) * Span(0) + Span(1) * Span(1) + Span(2) * Span(2));
            var view = SelectionManager.Views.FirstOrDefault() ?? (this as DrawingDoc)?.ActiveDrawingView;
            var dimension = new DisplayDimension(new Dimension { Name = "D" + (Annotations.Count + 1), SystemValue = value });
            dimension.Annotation.Document = this;
            dimension.Annotation.SetPosition(x, y, z);
            if (view != null) { view.DisplayDimensions.Add(dimension); dimension.View = view; } else Annotations.Add(dimension.Annotation);
            return dimension;
        }

        /// <summary>Sets the colour and the other material values of the selected faces.</summary>
        public bool SelectedFaceProperties(int rgbColor, double ambient, double diffuse, double specular, double shininess, double transparency, double emission, bool usePartProps, string name)
        {
            var faces = SelectionManager.Objects.OfType<Face2>().ToList();
            foreach (var face in faces)
                face.MaterialPropertyValues = new double[] { (rgbColor & 0xFF) / 255.0, ((rgbColor >> 8) & 0xFF) / 255.0, ((rgbColor >> 16) & 0xFF) / 255.0, ambient, diffuse, specular, shininess, transparency, emission };
            return faces.Count > 0;
        }

        /// <summary>Renames the first selected feature.</summary>
        public bool SelectedFeatureProperties(int rgbColor, double ambient, double diffuse, double specular, double shininess, double transparency, double emission, bool usePartProps, bool suppressed, string name)
        {
            var feature = SelectionManager.Objects.OfType<Feature>().FirstOrDefault();
            if (feature == null) return false;
            if (!string.IsNullOrEmpty(name)) feature.Name = name;
            return true;
        }

        internal bool Write(string path)
        {
            var text = new System.Text.StringBuilder();
            text.AppendLine($"{(swDocumentTypes_e)GetType()} {GetTitle()}");
            foreach (var name in (object[])Extension.CustomPropertyManager("").GetNames() ?? new object[0])
                text.AppendLine($"property {name} = {Extension.CustomPropertyManager("").Value((string)name)}");
            foreach (var configuration in ConfigurationManager.Configurations)
            {
                text.AppendLine($"configuration {configuration.Name}");
                foreach (var name in (object[])configuration.CustomPropertyManager.GetNames() ?? new object[0])
                    text.AppendLine($"  property {name} = {configuration.CustomPropertyManager.Value((string)name)}");
            }
            foreach (var (name, body) in NamedSolidBodies()) text.AppendLine($"body {name}").AppendLine($"  box {string.Join(" ", body.Box.Select(v => v.ToString("R", System.Globalization.CultureInfo.InvariantCulture)))}");
            var sheets = (this as DrawingDoc)?.Sheets ?? new List<Sheet>();
            // A DXF or DWG holds the active sheet alone when the application's multi-sheet option says so.
            if (new[] { ".DXF", ".DWG" }.Contains(Path.GetExtension(path).ToUpperInvariant()) && App?.GetUserPreferenceIntegerValue((int)swUserPreferenceIntegerValue_e.swDxfMultiSheetOption) == (int)swDxfMultisheet_e.swDxfActiveSheetOnly)
                sheets = sheets.Where(s => s == (this as DrawingDoc).IGetCurrentSheet()).ToList();
            foreach (var sheet in sheets) text.AppendLine($"sheet {sheet.Name}");
            foreach (var reference in References()) text.AppendLine($"reference {reference.GetPathName()}");
            var folder = Path.GetDirectoryName(Path.GetFullPath(path));
            Directory.CreateDirectory(folder);
            File.WriteAllText(path, text.ToString());
            return true;
        }

        /// <summary>Writes the document at its own path.</summary>
        public bool Save3(int options, ref int errors, ref int warnings)
        {
            errors = string.IsNullOrEmpty(PathName) ? 1 : 0;
            if (errors != 0) return false;
            SaveFlag = false;
            if ((options & (int)swSaveAsOptions_e.swSaveAsOptions_SaveReferenced) != 0)
                foreach (var reference in References().Where(r => !string.IsNullOrEmpty(r?.PathName))) reference.Write(reference.PathName);
            return Write(PathName);
        }

        /// <summary>Writes the document at the path, whose extension names the format; a native format moves the document there unless saved as a copy.</summary>
        internal bool SaveAsFile(string path, int options)
        {
            if (!Path.HasExtension(path) || !Write(path)) return false;
            var native = TypeOf(path) == (swDocumentTypes_e)GetType() && Path.GetExtension(path).StartsWith(".SLD", StringComparison.OrdinalIgnoreCase);
            if (native && (options & (int)swSaveAsOptions_e.swSaveAsOptions_Copy) == 0) PathName = path;
            return true;
        }

        public int SaveAs3(string path, int version, int options) => SaveAsFile(path, options) ? 0 : 1;

        public bool SaveAs4(string path, int version, int options, ref int errors, ref int warnings)
        {
            var saved = SaveAsFile(path, options);
            errors = saved ? 0 : 1;
            return saved;
        }
    }

    public partial class PartDoc : ModelDoc2
    {
        public PartDoc(string pathName) : base(swDocumentTypes_e.swDocPART, pathName) { }

        public List<Body2> Bodies { get; } = new List<Body2>();

        /// <summary>Adds a body to the part.</summary>
        public Body2 AddBody(Body2 body)
        {
            Bodies.Add(body);
            body.Document = this;
            return body;
        }

        internal override IEnumerable<Body2> SolidBodies() => Bodies.Where(b => b.BodyType == (int)swBodyType_e.swSolidBody);

        public object GetBodies2(int bodyType, bool visibleOnly) =>
            Sw.Arr(Bodies.Where(b => (bodyType == (int)swBodyType_e.swAllBodies || b.BodyType == bodyType) && (!visibleOnly || b.Visible)));

        /// <summary>Min and max corner of the box around the bodies.</summary>
        public object GetPartBox(bool visibleOnly) => Body2.Union(Bodies.Where(b => !visibleOnly || b.Visible));

        public object IFirstFeature() => FirstFeature();

        public object FeatureByName(string name) => AllFeatures().FirstOrDefault(f => f.Name == name);

        public bool ForceRebuild() => true;

        public bool IsWeldment() => AllFeatures().Any(f => f.TypeName == "WeldmentFeature");

        /// <summary>Keeps one display state per configuration.</summary>
        public bool RemoveAllDisplayStates()
        {
            var removed = false;
            foreach (var configuration in ConfigurationManager.Configurations)
                while (configuration.DisplayStates.Count > 1) { configuration.DisplayStates.RemoveAt(1); removed = true; }
            return removed;
        }

        public void SketchConstraintsDelAll() => SketchManager.ActiveSketch?.RelationManager.DeleteAllRelations();

        /// <summary>Adds the body as a feature of its own.</summary>
        public Feature CreateFeatureFromBody3(Body2 body, bool makeRefSurface, int options)
        {
            AddBody(body);
            var feature = AddFeature(new Feature { Name = "Imported" + Features.Count, TypeName = "BaseBody" });
            feature.Bodies.Add(body);
            return feature;
        }

        /// <summary>Inserts the bodies of another open part.</summary>
        public Feature InsertPart2(string fileName, int options)
        {
            var other = App?.Find(fileName) as PartDoc;
            if (other == null) return null;
            var feature = AddFeature(new Feature { Name = Path.GetFileNameWithoutExtension(fileName), TypeName = "Stock" });
            foreach (var body in other.Bodies) feature.Bodies.Add(AddBody(body.Copy()));
            return feature;
        }

        /// <summary>Writes the selected bodies as a new part file.</summary>
        public bool SaveToFile3(string fileName, int options, int cutListOption, bool autoInsert, string template, ref int errors, ref int warnings)
        {
            var bodies = SelectionManager.Objects.OfType<Body2>().ToList();
            var part = new PartDoc(fileName);
            foreach (var body in bodies) part.AddBody(body.Copy());
            errors = bodies.Count == 0 ? 1 : 0;
            return errors == 0 && part.Write(fileName);
        }

        /// <summary>Writes the flat pattern or the selected faces as a DXF/DWG file.</summary>
        public bool ExportToDWG2(string filePath, string modelName, int action, bool exportToSingleFile, object alignment, bool isXDirFlipped, bool isYDirFlipped, int sheetMetalOptions, object views)
        {
            var faces = SelectionManager.Objects.OfType<Face2>().ToList();
            if (action == (int)swExportToDWG_e.swExportToDWG_ExportSelectedFacesOrLoops && faces.Count == 0) return false;
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(filePath)));
            File.WriteAllLines(filePath, new[] { $"model {modelName}", $"configuration {ConfigurationManager.ActiveConfiguration?.Name}" }
                .Concat(faces.Select(f => $"face {f.FaceId}")).Concat(Bodies.Where(b => b.IsSheetMetal()).Select(b => $"flat pattern {b.Name}")));
            return true;
        }
    }

    public partial class AssemblyDoc : ModelDoc2
    {
        public AssemblyDoc(string pathName) : base(swDocumentTypes_e.swDocASSEMBLY, pathName) { }

        /// <summary>The top-level components.</summary>
        public List<Component2> Components { get; } = new List<Component2>();

        /// <summary>Adds a component of the document to the assembly.</summary>
        public Component2 AddComponent(ModelDoc2 doc, Component2 parent = null)
        {
            var siblings = parent?.Children ?? Components;
            var name = Path.GetFileNameWithoutExtension(doc.GetPathName() ?? doc.GetTitle());
            var component = new Component2 { ModelDoc = doc, Parent = parent, Assembly = this, Name2 = $"{name}-{siblings.Count(c => c.ModelDoc == doc) + 1}", ReferencedConfiguration = doc.ConfigurationManager.ActiveConfiguration?.Name };
            siblings.Add(component);
            return component;
        }

        internal IEnumerable<Component2> AllComponents() => Components.SelectMany(c => new[] { c }.Concat(c.AllChildren()));

        internal override IEnumerable<ModelDoc2> References() => Components.Select(c => c.ModelDoc);

        internal override IEnumerable<Body2> SolidBodies() => AllComponents().Where(c => !c.IsSuppressed()).SelectMany(c => c.ModelDoc?.SolidBodies() ?? Enumerable.Empty<Body2>());

        public int GetComponentCount(bool topLevelOnly) => topLevelOnly ? Components.Count : AllComponents().Count();

        public object GetComponents(bool topLevelOnly) => Sw.Arr(topLevelOnly ? Components : AllComponents());

        /// <summary>Resolves the lightweight components.</summary>
        public int ResolveAllLightWeightComponents(bool warnUser)
        {
            foreach (var component in AllComponents().Where(c => c.Suppression == (int)swComponentSuppressionState_e.swComponentLightweight).ToList())
            {
                component.Suppression = (int)swComponentSuppressionState_e.swComponentFullyResolved;
                ComponentStateChangeNotify2?.Invoke(component.ModelDoc, component.Name2, (short)swComponentSuppressionState_e.swComponentLightweight, (short)swComponentSuppressionState_e.swComponentFullyResolved);
            }
            return 0;
        }

        public Component2 EditedComponent { get; private set; }

        /// <summary>Edits the selected component in the assembly.</summary>
        public int EditPart2(bool silent, bool allowReadOnly, ref int information)
        {
            EditedComponent = SelectionManager.Objects.OfType<Component2>().FirstOrDefault();
            return EditedComponent == null ? 1 : 0;
        }

        public void EditAssembly() => EditedComponent = null;
    }

    public partial class DrawingDoc : ModelDoc2
    {
        private Sheet _currentSheet;
        public DrawingDoc(string pathName) : base(swDocumentTypes_e.swDocDRAWING, pathName) { }
        public List<Sheet> Sheets { get; } = new List<Sheet>();
        public View ActiveDrawingView { get; private set; }

        internal override IEnumerable<ModelDoc2> References() => Sheets.SelectMany(s => s.Views).Select(v => v.ReferencedDocument);

        public object GetCurrentSheet()
        {
            var sheet = _currentSheet != null && Sheets.Contains(_currentSheet) ? _currentSheet : Sheets.FirstOrDefault();
            if (sheet != null) sheet.Drawing = this;
            return sheet;
        }

        public Sheet IGetCurrentSheet() => (Sheet)GetCurrentSheet();

        public object GetSheetNames() => Sheets.Select(s => s.Name).ToArray();

        public bool ActivateSheet(string name)
        {
            var sheet = Sheets.FirstOrDefault(s => s.Name == name);
            if (sheet != null) _currentSheet = sheet;
            return sheet != null;
        }

        public bool ActivateView(string name)
        {
            var view = IGetCurrentSheet()?.Views.FirstOrDefault(v => v.Name == name);
            if (view != null) ActiveDrawingView = view;
            return view != null;
        }

        /// <summary>The current sheet's own view, followed by its drawing views.</summary>
        public object GetFirstView() => IGetCurrentSheet()?.SheetView;

        private View AddView(View view, double x, double y)
        {
            var sheet = IGetCurrentSheet();
            if (sheet == null || view.ReferencedDocument == null) return null;
            view.Name = "Drawing View" + (Sheets.Sum(s => s.Views.Count) + 1);
            view.Position = new[] { x, y };
            view.ReferencedConfiguration ??= view.ReferencedDocument.ConfigurationManager.ActiveConfiguration?.Name;
            sheet.AddView(view);
            AddUndo(() => sheet.Views.Remove(view));
            return view;
        }

        private ModelDoc2 Model(string path) { int errors = 0, warnings = 0; return App?.Find(path) ?? App?.OpenDoc6(path, (int)TypeOf(path), 1, "", ref errors, ref warnings); }

        public View CreateDrawViewFromModelView3(string modelName, string viewName, double x, double y, double z) =>
            AddView(new View { ReferencedDocument = Model(modelName), Type = (int)swDrawingViewTypes_e.swDrawingNamedView, Orientation = viewName }, x, y);

        public View CreateFlatPatternViewFromModelView3(string modelName, string configName, double x, double y, double z, bool hideBendLines, bool flipView) =>
            AddView(new View { ReferencedDocument = Model(modelName), ReferencedConfiguration = string.IsNullOrEmpty(configName) ? null : configName, Type = (int)swDrawingViewTypes_e.swDrawingNamedView, Orientation = "FlatPattern", IsFlatPattern = true }, x, y);

        public View CreateRelativeView(string modelName, double x, double y, int firstOrientation, int secondOrientation) =>
            AddView(new View { ReferencedDocument = Model(modelName), Type = (int)swDrawingViewTypes_e.swDrawingRelativeView, Orientation = "Relative" }, x, y);

        /// <summary>A view projected from the selected view.</summary>
        public View CreateUnfoldedViewAt3(double x, double y, double z, bool notAligned)
        {
            var parent = SelectionManager.Objects.OfType<View>().FirstOrDefault();
            if (parent == null) return null;
            return AddView(new View { ReferencedDocument = parent.ReferencedDocument, ReferencedConfiguration = parent.ReferencedConfiguration, Type = (int)swDrawingViewTypes_e.swDrawingProjectedView, ScaleDecimal = parent.ScaleDecimal, Orientation = "Projected" }, x, y);
        }

        /// <summary>A general table on the current sheet.</summary>
        public TableAnnotation InsertTableAnnotation2(bool useAnchorPoint, double x, double y, int anchorType, string tableTemplate, int rows, int columns)
        {
            var sheet = IGetCurrentSheet();
            if (sheet == null) return null;
            var table = new TableAnnotation(rows, columns);
            sheet.SheetView.Tables.Add(table);
            return table;
        }

        /// <summary>Pastes copied sheets after the current one.</summary>
        public bool PasteSheet(int insertOption, int renameOption)
        {
            var sheets = Clipboard.OfType<Sheet>().ToList();
            foreach (var sheet in sheets)
            {
                var copy = new Sheet { Name = sheet.Name + "(" + (Sheets.Count + 1) + ")", Width = sheet.Width, Height = sheet.Height };
                foreach (var view in sheet.Views) copy.AddView(view.Copy());
                Sheets.Add(copy);
            }
            return sheets.Count > 0;
        }
    }

    public partial class ModelDocExtension
    {
        private readonly ModelDoc2 _doc;
        private readonly CustomPropertyManager _documentProperties = new CustomPropertyManager();
        public ModelDocExtension(ModelDoc2 doc) { _doc = doc; }

        /// <summary>Document properties for "", the named configuration's otherwise.</summary>
        public CustomPropertyManager get_CustomPropertyManager(string configName) => CustomPropertyManager(configName);

        public CustomPropertyManager CustomPropertyManager(string configName) =>
            string.IsNullOrEmpty(configName) ? _documentProperties : _doc.ConfigurationManager.Configurations.FirstOrDefault(c => c.Name == configName)?.CustomPropertyManager;

        /// <summary>Selects the object of the type and name.</summary>
        public bool SelectByID2(string name, string type, double x, double y, double z, bool append, int mark, object callout, int selectOption)
        {
            var obj = _doc.SelectionManager.FindByName(name ?? "", (type ?? "").ToUpperInvariant());
            // A miss still replaces the selection when append is False: the list ends empty.
            if (obj == null) { if (!append) _doc.SelectionManager.Clear(); return false; }
            _doc.SelectionManager.Add(obj, append, mark);
            return true;
        }

        public int MultiSelect2(object objects, bool append, SelectData data)
        {
            if (!append) _doc.SelectionManager.Clear();
            var count = 0;
            foreach (var obj in objects as System.Collections.IEnumerable ?? new object[0]) { _doc.SelectionManager.Add(obj, true, data?.Mark ?? 0, data?.View); count++; }
            return count;
        }

        public bool DeleteSelection2(int options) => _doc.DeleteSelection(false);

        public bool ForceRebuildAll() => true;

        public bool AlignDimensions(int alignType, double spacing) => _doc.SelectionManager.Objects.OfType<DisplayDimension>().Any();

        public MassProperty2 CreateMassProperty2() => new MassProperty2(_doc);

        public Measure CreateMeasure() => new Measure(_doc);

        public AdvancedSaveAsOptions GetAdvancedSaveAsOptions(int type) => new AdvancedSaveAsOptions();

        public object GetLastFeatureAdded() => _doc.Features.LastOrDefault();

        public int GetUserPreferenceInteger(int preference, int option) => _doc.UserPreferenceIntegerValues.TryGetValue(preference, out var value) ? value : _doc.LengthUnit;

        public bool RemoveMaterialProperty(int configOption, object configNames) { _doc.MaterialPropertyValues = null; return true; }

        /// <summary>Renames the file of the selected component's document, else of this one, keeping its folder and extension.</summary>
        public int RenameDocument(string newName)
        {
            var doc = _doc.SelectionManager.Objects.OfType<Component2>().FirstOrDefault()?.ModelDoc ?? _doc;
            if (string.IsNullOrEmpty(doc.PathName)) return 1;
            doc.PathName = Path.Combine(Path.GetDirectoryName(doc.PathName), newName + Path.GetExtension(doc.PathName));
            return 0;
        }

        /// <summary>Moves the feature into the folder.</summary>
        public bool ReorderFeature(string featureName, string folderName, int moveLocation)
        {
            var feature = _doc.AllFeatures().FirstOrDefault(f => f.Name == featureName);
            var folder = _doc.AllFeatures().FirstOrDefault(f => f.Name == folderName);
            if (feature == null || folder == null || feature == folder) return false;
            _doc.RemoveFeature(feature);
            folder.AddSubFeature(feature);
            return true;
        }

        public bool SaveAs(string path, int version, int options, object exportData, ref int errors, ref int warnings)
        {
            var saved = (exportData as ExportPdfData)?.Write(path, _doc) ?? _doc.SaveAsFile(path, options);
            errors = saved ? 0 : 1;
            return saved;
        }

        public bool SaveAs3(string path, int version, int options, object exportData, object advancedSaveAsOptions, ref int errors, ref int warnings) =>
            SaveAs(path, version, options, exportData, ref errors, ref warnings);

        /// <summary>A bill of materials of the assembly's components, one row per document.</summary>
        public BomTableAnnotation InsertBomTable4(string templateName, double x, double y, int bomType, string configuration, bool hidden, int indentedNumbering, bool detailedCutList, bool dissolvePartLevelRows)
        {
            var assembly = _doc as AssemblyDoc;
            if (assembly == null) return null;
            var table = BomTableAnnotation.Of(assembly.AllComponents(), bomType);
            _doc.AddFeature(table.BomFeature);
            return table;
        }
    }

    public partial class ConfigurationManager
    {
        private readonly ModelDoc2 _doc;
        public ConfigurationManager(ModelDoc2 doc) { _doc = doc; }
        public List<Configuration> Configurations { get; } = new List<Configuration>();
        public Configuration ActiveConfiguration { get; set; }

        public Configuration AddConfiguration(string name)
        {
            var configuration = new Configuration { Name = name, Document = _doc };
            Configurations.Add(configuration);
            ActiveConfiguration ??= configuration;
            return configuration;
        }

        public Configuration AddConfiguration2(string name, string comment, string alternateName, int options, string parentConfigName, string description, bool rebuild) =>
            _doc.AddConfiguration3(name, comment, alternateName, options);
    }

    public partial class Configuration
    {
        public string Name { get; set; }
        public CustomPropertyManager CustomPropertyManager { get; } = new CustomPropertyManager();
        public bool SuppressNewFeatures { get; set; }
        public List<string> DisplayStates { get; } = new List<string> { "<Default>_Display State 1" };
        internal ModelDoc2 Document { get; set; }

        /// <summary>The document as a component; an assembly's children are its components. Drawings have none.</summary>
        public object GetRootComponent3(bool resolve)
        {
            if (Document == null || Document is DrawingDoc) return null;
            var assembly = Document as AssemblyDoc;
            var root = new Component2 { ModelDoc = Document, Assembly = assembly, Name2 = Path.GetFileNameWithoutExtension(Document.GetTitle() ?? ""), ReferencedConfiguration = Name };
            if (assembly != null) root.Children.AddRange(assembly.Components);
            return root;
        }

        public object GetRootComponent() => GetRootComponent3(true);

        /// <summary>The cut-list folders of the part.</summary>
        public object GetCutListItems() => Sw.Arr(Document?.AllFeatures().Where(f => f.TypeName == "CutListFolder") ?? Enumerable.Empty<Feature>());
    }

    /// <summary>Named text properties; a value is returned as written (no expressions).</summary>
    public partial class CustomPropertyManager
    {
        private readonly Dictionary<string, string> _values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, int> _types = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);

        public int Count => _values.Count;

        public object GetNames() => _values.Count == 0 ? null : _values.Keys.ToArray();

        internal string Value(string name) => _values.TryGetValue(name, out var value) ? value : null;

        public int Get6(string name, bool useCached, out string valOut, out string resolvedValOut, out bool wasResolved, out bool linkToProperty)
        {
            linkToProperty = false;
            wasResolved = _values.TryGetValue(name, out var value);
            valOut = resolvedValOut = value ?? string.Empty;
            return (int)(wasResolved ? swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue : swCustomInfoGetResult_e.swCustomInfoGetResult_NotPresent);
        }

        public bool Get5(string name, bool useCached, out string valOut, out string resolvedValOut, out bool wasResolved) =>
            Get6(name, useCached, out valOut, out resolvedValOut, out wasResolved, out _) == (int)swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue;

        public int GetType2(string name) => _types.TryGetValue(name, out var type) ? type : (int)swCustomInfoType_e.swCustomInfoUnknown;

        public bool IsCustomPropertyEditable(string name, string configuration) => true;

        public int Add3(string name, int type, string value, int overwrite)
        {
            if (_values.ContainsKey(name) && overwrite == 0) return 1;
            _values[name] = value;
            _types[name] = type;
            return 0;
        }

        public int Set2(string name, string value)
        {
            if (!_values.ContainsKey(name)) return 1;
            _values[name] = value;
            return 0;
        }

        public int Delete2(string name) { _types.Remove(name); return _values.Remove(name) ? 0 : 1; }
    }

    /// <summary>The members that cut-list folders answer through their own interface.</summary>
    public interface ICutListItem
    {
        CustomPropertyManager CustomPropertyManager { get; }
    }

    public interface IFeature
    {
        object GetSpecificFeature2();
    }

    public partial class Feature : ICutListItem, IFeature
    {
        public string Name { get; set; }
        public string TypeName { get; set; }
        public int Visible { get; set; } = (int)swVisibilityState_e.swVisibilityStateShown;
        public bool ExcludeFromCutList { get; set; }
        public object SpecificFeature { get; set; }
        public CustomPropertyManager CustomPropertyManager { get; } = new CustomPropertyManager();
        internal Feature Next { get; set; }
        internal ModelDoc2 Document { get; set; }
        internal Feature Parent { get; private set; }
        public List<Feature> SubFeatures { get; } = new List<Feature>();
        public List<Face2> Faces { get; } = new List<Face2>();
        public List<Body2> Bodies { get; } = new List<Body2>();
        public List<DisplayDimension> DisplayDimensions { get; } = new List<DisplayDimension>();
        /// <summary>The configurations in which the feature is suppressed.</summary>
        public HashSet<string> SuppressedIn { get; } = new HashSet<string>();
        public object Definition { get; set; }
        public object MaterialPropertyValues { get; set; }

        public string GetTypeName2() => TypeName;
        public string GetTypeName() => TypeName;
        public object GetNextFeature() => Next;
        public object GetSpecificFeature2() => SpecificFeature ?? this;

        public Feature AddSubFeature(Feature feature)
        {
            if (SubFeatures.Count > 0) SubFeatures[SubFeatures.Count - 1].Next = feature;
            SubFeatures.Add(feature);
            feature.Parent = this;
            feature.Document ??= Document;
            return feature;
        }

        internal IEnumerable<Feature> AllSubFeatures() => SubFeatures.SelectMany(f => new[] { f }.Concat(f.AllSubFeatures()));

        public object GetFirstSubFeature() => SubFeatures.FirstOrDefault();
        public object GetNextSubFeature() => Parent == null ? null : Next;

        public object GetFaces() => Sw.Arr(Faces);
        public object GetAffectedFaces() => GetFaces();

        public object GetFirstDisplayDimension() => DisplayDimensions.FirstOrDefault();
        public object GetNextDisplayDimension(object previous) => DisplayDimensions.SkipWhile(d => d != previous).Skip(1).FirstOrDefault();

        public object GetDefinition() => Definition;
        public bool ModifyDefinition(object definition, object document, object component) { Definition = definition; return true; }

        public string GetNameForSelection(out string objectType)
        {
            objectType = "BODYFEATURE";
            return $"{Name}@{Path.GetFileNameWithoutExtension(Document?.GetTitle() ?? "")}";
        }

        public bool IsSuppressed() => SuppressedIn.Contains(Document?.ConfigurationManager.ActiveConfiguration?.Name);

        public bool SetSuppression2(int action, int configurationOption, object configurationNames)
        {
            var names = configurationOption == (int)swInConfigurationOpts_e.swAllConfiguration ? Document?.ConfigurationManager.Configurations.Select(c => c.Name)
                : configurationOption == (int)swInConfigurationOpts_e.swSpecifyConfiguration ? (configurationNames as System.Collections.IEnumerable)?.Cast<string>()
                : new[] { Document?.ConfigurationManager.ActiveConfiguration?.Name };
            foreach (var name in names ?? Enumerable.Empty<string>())
                if (action == (int)swFeatureSuppressionAction_e.swSuppressFeature) SuppressedIn.Add(name); else SuppressedIn.Remove(name);
            return true;
        }

        public bool Select2(bool append, int mark) => Document?.SelectionManager.Add(this, append, mark) ?? false;
        public bool Select(bool append) => Select2(append, 0);
        public bool DeSelect() => Document?.SelectionManager.Remove(this) ?? false;

        public bool RemoveMaterialProperty2(int configurationOption, object configurationNames) { MaterialPropertyValues = null; return true; }
        public void SetMaterialPropertyValues(object values) => MaterialPropertyValues = values;
    }

    /// <summary>A cut-list folder's bodies and kind.</summary>
    public partial class BodyFolder
    {
        public List<object> Bodies { get; } = new List<object>();
        public int CutListType { get; set; } = (int)swCutListType_e.swSolidBodyCutList;
        public bool AutomaticCutList { get; set; } = true;
        public int GetBodyCount() => Bodies.Count;
        public object GetBodies() => Sw.Arr(Bodies);
        public int GetCutListType() => CutListType;
        public bool GetAutomaticCutList() => AutomaticCutList;
        public bool SetAutomaticCutList(bool automatic) { AutomaticCutList = automatic; return true; }
        public bool UpdateCutList() => true;
    }

    public partial class Sheet
    {
        private View _sheetView;
        public string Name { get; set; }
        public string CustomPropertyView { get; set; } = string.Empty;
        public List<View> Views { get; } = new List<View>();
        internal DrawingDoc Drawing { get; set; }
        /// <summary>Size in metres; A3 landscape unless set.</summary>
        public double Width { get; set; } = 0.42;
        public double Height { get; set; } = 0.297;
        /// <summary>Zone margins: top, bottom, right, left.</summary>
        public double[] ZoneMargins { get; set; } = new double[4];
        /// <summary>The sheet's own view, which holds its notes and tables.</summary>
        public View SheetView => _sheetView ??= new View { Name = Name, Type = (int)swDrawingViewTypes_e.swDrawingSheet, Sheet = this };

        public string GetName() => Name;
        public object GetViews() => Views.Count == 0 ? null : Views.Cast<object>().ToArray();

        public View AddView(View view)
        {
            Views.Add(view);
            view.Sheet = this;
            return view;
        }

        public int GetSize(ref double width, ref double height)
        {
            width = Width;
            height = Height;
            return 0;
        }

        public double GetZoneMargin(int location) => ZoneMargins[location];
    }
}
