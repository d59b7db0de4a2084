// Stand-in for the CAD system's interop assembly (SolidWorks.Interop.sldworks), part four: the
// members that the executer's (016) export, drawing and data tools call, as plain in-memory data.
// Not the CAD system.
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    public partial class ModelDoc2
    {
        /// <summary>A document of the type, filled from a file this stand-in wrote: properties, configurations, bodies and sheets.</summary>
        internal static ModelDoc2 Read(swDocumentTypes_e type, string path)
        {
            var doc = Create(type, path);
            var properties = doc.Extension.CustomPropertyManager("");
            foreach (var line in File.ReadAllLines(path))
            {
                var words = line.Trim().Split(new[] { ' ' }, 2);
                var value = words.Length > 1 ? words[1] : "";
                var property = value.Split(new[] { " = " }, 2, StringSplitOptions.None);
                switch (words[0])
                {
                    case "property" when property.Length == 2: properties.Add3(property[0], (int)swCustomInfoType_e.swCustomInfoText, property[1], 1); break;
                    case "configuration":
                        var configuration = doc.ConfigurationManager.Configurations.FirstOrDefault(c => c.Name == value) ?? doc.ConfigurationManager.AddConfiguration(value);
                        properties = configuration.CustomPropertyManager; break;
                    case "body": (doc as PartDoc)?.AddBody(new Body2 { Name = value }); break;
                    case "box" when doc is PartDoc part && part.Bodies.Count > 0:
                        part.Bodies.Last().Box = value.Split(' ').Select(v => double.Parse(v, System.Globalization.CultureInfo.InvariantCulture)).ToArray(); break;
                    case "sheet": (doc as DrawingDoc)?.Sheets.Add(new Sheet { Name = value }); break;
                }
            }
            return doc;
        }

        /// <summary>The solid bodies as a file names them.</summary>
        internal virtual IEnumerable<(string name, Body2 body)> NamedSolidBodies() => SolidBodies().Select(b => (b.Name, b));
    }

    public partial class AssemblyDoc
    {
        /// <summary>Each component's bodies, named after the component: "Bracket-2-solid1".</summary>
        internal override IEnumerable<(string name, Body2 body)> NamedSolidBodies() =>
            AllComponents().Where(c => !c.IsSuppressed()).SelectMany(c => (c.ModelDoc?.SolidBodies() ?? Enumerable.Empty<Body2>()).Select((b, i) => ($"{c.Name2}-solid{i + 1}", b)));
    }

    public partial class PartDoc
    {
        /// <summary>One weldment cut-list folder per geometry (sizes and face areas) of the solid bodies outside a cut list.</summary>
        internal void AddCutListFolders()
        {
            var listed = AllFeatures().Select(f => f.GetSpecificFeature2()).OfType<BodyFolder>().SelectMany(f => f.Bodies).ToList();
            string Geometry(Body2 b) => string.Join(" ", Enumerable.Range(0, 3).Select(i => Math.Round(b.Box[i + 3] - b.Box[i], 6)).OrderBy(v => v)
                .Concat(b.Faces.Select(f => Math.Round(f.Area, 9)).OrderBy(v => v)));
            foreach (var group in SolidBodies().Where(b => !listed.Contains(b)).GroupBy(Geometry))
            {
                var folder = new BodyFolder { CutListType = (int)swCutListType_e.swWeldmentCutlist };
                folder.Bodies.AddRange(group);
                AddFeature(new Feature { Name = $"Cut-List-Item{AllFeatures().Count(f => f.TypeName == "CutListFolder") + 1}", TypeName = "CutListFolder", SpecificFeature = folder });
            }
        }
    }

    public partial class View
    {
        /// <summary>Adds a dimension to the view.</summary>
        public DisplayDimension AddDisplayDimension(DisplayDimension dimension)
        {
            DisplayDimensions.Add(dimension);
            dimension.View = this;
            return dimension;
        }
    }
}
