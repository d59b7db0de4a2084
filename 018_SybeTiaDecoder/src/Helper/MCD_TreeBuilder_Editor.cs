/*
 * Builds a WinForms tree of the property paths that decoder codes can reference, walking a root
 * type's properties by reflection, then checks the <...> tags in written text against that tree's
 * leaf paths. TraverseProperties descends into class properties. For interface properties it
 * descends into the concrete classes that GetImplementationsWithAttribute finds in loaded
 * assemblies and filters by their MCDExtendedClassAttribute targets. It cuts a branch with a "..."
 * node at the depth limit or when a type is already on the current path. It also merges sibling
 * nodes whose subtrees carry the same property names. Validation flattens a TreeView holding those
 * nodes into separator-joined leaf paths and marks each tag in a RichTextBox as valid, valid with
 * warning or invalid.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SybeTia.Decoder.Attributes;
using SybeTia.CCLib.Const;
using static SybeTia.CCLib.Helpers.DecoderManager;
using static SybeTia.CCLib.Helpers.LocalesManager;
using static SybeTia.Decoder.Helper.MCD_TreeBuilder_Editor.Validation;

namespace SybeTia.Decoder.Helper
{
    public static class MCD_TreeBuilder_Editor
    {
        /// <summary>
        /// Starts at depth 0 with an empty path set; the returned nodes are the root type's
        /// properties, not a node for rootType itself.
        /// </summary>
        public static List<TreeNode> BuildPropertyTree(Type rootType, MCDAllowedSWObjectInstanceBlock_e[] allowedTargets, CLib.Models.Tool TargetToolInfo)
        {
            return TraverseProperties(rootType, allowedTargets, TargetToolInfo, new HashSet<Type>(), 0);
        }

        /// <summary>
        /// Returns the child nodes for one type. currentPath holds the types from the root down to
        /// here, and each child call gets its own copy, so a type may repeat on sibling branches
        /// but not twice on one branch. IgnoreFilter, once true, is passed to every deeper call.
        /// </summary>
        private static List<TreeNode> TraverseProperties(Type type, MCDAllowedSWObjectInstanceBlock_e[] allowedTargets, CLib.Models.Tool toolData, HashSet<Type> currentPath, int currentDepth, int maxDepth = 6, bool IgnoreFilter = false)
        {
            var result = new List<TreeNode>();

            // With the default maxDepth of 6, a type reached at depth 6 yields a single "..."
            // child instead of its properties; Validation skips such nodes, so they never become
            // valid paths.
            if (currentDepth >= maxDepth)
            {
                result.Add(new TreeNode("..."));
                return result;
            }

            // A type already on this branch would recurse without end, so it gets a "..."
            // placeholder instead.
            if (currentPath.Contains(type))
            {
                result.Add(new TreeNode("..."));
                return result;
            }

            currentPath.Add(type);

            var properties = GetOwnAndInterfaceProperties(type);
            // Keyed first by property name, then by the type name shown, so an interface property
            // with several implementations collects one node per implementation before the merge
            // below.
            var groupedByPropertyName = new Dictionary<string, Dictionary<string, TreeNode>>();

            foreach (var prop in properties)
            {
                var propType = prop.PropertyType;

                // Primitive, string and enum properties are leaves. Structs that are none of
                // these, such as decimal, match none of the branches below and get no node.
                if (IsPrimitiveOrFinal(propType))
                {
                    var node = new TreeNode($"{prop.Name} : {propType.Name}");

                    if (!groupedByPropertyName.TryGetValue(prop.Name, out var subDict))
                    {
                        subDict = [];
                        groupedByPropertyName[prop.Name] = subDict;
                    }

                    subDict[propType.Name] = node;
                }
                else
                {
                    if (propType.IsInterface)
                    {
                        // Each matching concrete class becomes its own branch, labelled with the
                        // property name and that class's name.
                        var implementations = GetImplementationsWithAttribute(propType, allowedTargets, currentDepth, toolData, IgnoreFilter);
                        foreach (var implType in implementations)
                        {
                            var newPath = new HashSet<Type>(currentPath);
                            var children = TraverseProperties(implType, allowedTargets, toolData, newPath, currentDepth + 1, maxDepth, IgnoreFilter);
                            var node = new TreeNode($"{prop.Name} : {implType.Name}");
                            node.Nodes.AddRange([.. children]);

                            if (!groupedByPropertyName.TryGetValue(prop.Name, out var subDict))
                            {
                                subDict = [];
                                groupedByPropertyName[prop.Name] = subDict;
                            }

                            subDict[implType.Name] = node;
                        }
                    }
                    else if (propType.IsClass && propType != typeof(string))
                    {
                        var newPath = new HashSet<Type>(currentPath);
                        // A property of the root type whose type is Models.MCD_MC switches the
                        // attribute filter to the tool's document types for its whole subtree;
                        // elsewhere the inherited flag is kept as it is.
                        bool ignoreFilter = IgnoreFilter || (currentDepth == 0 && propType == typeof(Models.MCD_MC));
                        var children = TraverseProperties(propType, allowedTargets, toolData, newPath, currentDepth + 1, maxDepth, ignoreFilter);
                        var node = new TreeNode($"{prop.Name} : {propType.Name}");
                        node.Nodes.AddRange([.. children]);

                        if (!groupedByPropertyName.TryGetValue(prop.Name, out var subDict))
                        {
                            subDict = [];
                            groupedByPropertyName[prop.Name] = subDict;
                        }

                        subDict[propType.Name] = node;
                    }
                }
            }

            // Merge nodes sharing same property and structure
            foreach (var group in groupedByPropertyName)
            {
                var propertyName = group.Key;
                var implementations = group.Value;

                // The signature compares property names only, recursively, so implementations are
                // merged when their subtrees have the same shape, even if the types differ.
                var nodesBySignature = implementations.Values
                    .GroupBy(impl => GetNodeSignature(impl));

                foreach (var sigGroup in nodesBySignature.ToList())
                {
                    var groupList = sigGroup.ToList();

                    // Example: DOC resolved to classes A and B whose subtrees both list NAME and
                    // PATH gives one node "DOC : A / B" carrying the first node's children; if B
                    // also had SIZE, DOC stays as two separate nodes.
                    if (groupList.Count == 1)
                    {
                        result.Add(groupList[0]);
                    }
                    else
                    {
                        // The type name is the text after the first ':' in labels such as "DOC :
                        // A".
                        var typeNames = groupList
                            .Select(n => n.Text.Split(':')[1].Trim())
                            .Distinct();

                        var newNode = new TreeNode($"{propertyName} : {string.Join(" / ", typeNames)}");
                        newNode.Nodes.AddRange(groupList.First().Nodes.Cast<TreeNode>().ToArray());
                        result.Add(newNode);
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Builds e.g. "DOC|NAME|PATH" from the part of each label before ':', with children
        /// ordered by their full label so that sibling order does not change the result.
        /// </summary>
        private static string GetNodeSignature(TreeNode node)
        {
            var sb = new System.Text.StringBuilder();
            sb.Append(node.Text.Split(':')[0].Trim());

            foreach (TreeNode child in node.Nodes.Cast<TreeNode>().OrderBy(n => n.Text).ToList())
            {
                sb.Append("|");
                sb.Append(GetNodeSignature(child));
            }

            return sb.ToString();
        }

        /// <summary>
        /// Properties marked MCDIgnorePropertyAttribute are dropped. A class property wins over an
        /// interface property of the same name, because interface properties are added only under
        /// names not yet present.
        /// </summary>
        private static List<PropertyInfo> GetOwnAndInterfaceProperties(Type type)
        {
            var allProperties = type
                .GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => !Attribute.IsDefined(p, typeof(MCDIgnorePropertyAttribute)))
                .ToDictionary(p => p.Name);

            foreach (var iface in type.GetInterfaces())
            {
                var ifaceProps = iface
                    .GetProperties(BindingFlags.Public | BindingFlags.Instance)
                    .Where(p => !Attribute.IsDefined(p, typeof(MCDIgnorePropertyAttribute)));
                foreach (var prop in ifaceProps)
                {
                    if (!allProperties.ContainsKey(prop.Name))
                    {
                        allProperties[prop.Name] = prop;
                    }
                }
            }

            return [.. allProperties.Values];
        }

        private static bool IsPrimitiveOrFinal(Type type)
        {
            return type.IsPrimitive || type == typeof(string) || type.IsEnum;
        }

        /// <summary>
        /// Scans each assembly currently loaded into the AppDomain, so implementations in
        /// assemblies not yet loaded are not found.
        /// </summary>
        private static IEnumerable<Type> GetImplementationsWithAttribute(Type interfaceType, MCDAllowedSWObjectInstanceBlock_e[] allowedTargets, int CurrentDepth, CLib.Models.Tool TargetToolInfo, bool ignoreFilter)
        {
            var assemblies = AppDomain.CurrentDomain.GetAssemblies();
            var result = new List<Type>();

            foreach (var asm in assemblies)
            {
                Type[] types;
                try
                {
                    types = asm.GetTypes();
                }
                catch (ReflectionTypeLoadException ex)
                {
                    // When some types fail to load, the ones that did load are still checked.
                    types = ex.Types.Where(t => t != null).ToArray();
                }

                foreach (var t in types)
                {
                    // Only non-abstract classes implementing interfaceType qualify; the attributes
                    // read are those declared on the class itself, not inherited ones.
                    if (!t.IsClass || t.IsAbstract || !interfaceType.IsAssignableFrom(t))
                        continue;

                    var attributes = t.GetCustomAttributes(typeof(MCDExtendedClassAttribute), false)
                        .Cast<MCDExtendedClassAttribute>();

                    // With the filter switched off, the targets come from the document types the
                    // tool is available in, translated through Equivalent_SWDoc_To_MCDObject;
                    // document types without an entry are skipped.
                    List<MCDAllowedSWObjectInstanceBlock_e> ExtraAllowedTargets = [];

                    if (ignoreFilter)
                    {
                        foreach (var s in TargetToolInfo.AvailabledInDocuments)
                        {
                            if (Equivalent_SWDoc_To_MCDObject.TryGetValue(s, out var c))
                            {
                                ExtraAllowedTargets.Add(c);
                            }
                        }
                    }

                    // A match on the tool's documents is accepted at any depth. Otherwise, at
                    // depth 0 or 1 a class needs an attribute whose target is in allowedTargets,
                    // and from depth 2 every implementation is kept, with or without attributes.
                    // Example: a class tagged only Drawing, with allowedTargets {Part}, is left
                    // out at depth 1 but kept at depth 2.
                    if (ignoreFilter && attributes.Any(attr => ExtraAllowedTargets.Contains(attr.Target)))
                    {
                        result.Add(t);
                        continue;
                    }
                    else
                    if (CurrentDepth <= 1 && !attributes.Any(attr => allowedTargets.Contains(attr.Target)))
                    {
                        continue;
                    }

                    result.Add(t);
                }
            }

            return result.Distinct();
        }

        /// <summary>
        /// Walks up from the node, pushing each label's part before ':'; enumerating the stack pops
        /// the root first, so "NAME" under "DOC" gives DOC, then NAME, joined by
        /// SeparatorCharString. A null node gives an empty string.
        /// </summary>
        public static string GetFullNodePath(TreeNode? node)
        {
            var stack = new Stack<string>();

            while (node != null)
            {
                var typeName = node.Text.Split(':')[0].Trim();
                stack.Push(typeName);
                node = node.Parent;
            }

            return string.Join(SeparatorCharString, stack);
        }

        /// <summary>
        /// Maps each SolidWorks document type to the block target used in
        /// MCDExtendedClassAttribute; read when the filter is switched to the tool's documents.
        /// </summary>
        public static Dictionary<SolidWorks.Interop.swconst.swDocumentTypes_e, MCDAllowedSWObjectInstanceBlock_e> Equivalent_SWDoc_To_MCDObject = new()
{
    { SolidWorks.Interop.swconst.swDocumentTypes_e.swDocDRAWING,  MCDAllowedSWObjectInstanceBlock_e.Drawing },
    { SolidWorks.Interop.swconst.swDocumentTypes_e.swDocASSEMBLY, MCDAllowedSWObjectInstanceBlock_e.Assembly },
    { SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART,     MCDAllowedSWObjectInstanceBlock_e.Part }
};

        public static class Validation
        {
            /// <summary>
            /// Only leaves yield paths. Paths are compared as whole strings, so the separator
            /// passed here has to match the one used in written codes, which is also
            /// SeparatorCharString for the Item fallback.
            /// </summary>
            public static List<string> GetAllTreeViewPaths(TreeView treeView, string separator = ":")
            {
                var paths = new List<string>();
                foreach (TreeNode node in treeView.Nodes)
                {
                    BuildPathsRecursive(node, separator, "", paths);
                }
                return paths;
            }

            private static void BuildPathsRecursive(TreeNode node, string separator, string currentPath, List<string> paths)
            {
                // Merged labels such as "DOC : A / B" contribute only "DOC".
                var nodeText = node.Text.Split(":")[0].Trim();

                // A "..." node and everything under it add no path, so cut-off branches cannot
                // validate.
                if (nodeText == "...") { return; }

                var newPath = string.IsNullOrEmpty(currentPath) ? nodeText : currentPath + separator + nodeText;

                // A leaf already listed, compared case-insensitively, is not added again; the loop
                // below then has no children to visit.
                if (node.Nodes.Count == 0)
                {
                    if (!paths.Contains(newPath, StringComparer.OrdinalIgnoreCase))
                    {
                        paths.Add(newPath);
                        return;
                    }
                }

                foreach (TreeNode child in node.Nodes)
                {
                    BuildPathsRecursive(child, separator, newPath, paths);
                }
            }

            public static EditorValidationModel ValidateNodePaths(string input, List<string> validPaths, RichTextBox outputBox, string tagPattern = @"<(.*?)>")
            {
                EditorValidationModel result = new();
                // The default pattern is lazy, so "<A><B>" yields two tags, A and B; group 1 is
                // the text between the brackets.
                var matches = System.Text.RegularExpressions.Regex.Matches(input, tagPattern);

                var separator = SeparatorCharString;

                outputBox.Clear();
                // Black here is also the colour that AppendColoredText restores after each
                // coloured line.
                outputBox.ForeColor = System.Drawing.Color.Black;

                outputBox.AppendText(CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.WRITED_CODE_VALIDATING_CODES_MESSAGE + "\n\n");

                foreach (System.Text.RegularExpressions.Match match in matches)
                {
                    var inputPath = match.Groups[1].Value.Trim();
                    var UST = new Dictionary<string, string>
                    {
                        {"CODE_PATH", inputPath }
                    };

                    // A path containing "..." points into a cut-off branch and is always invalid.
                    if (inputPath.Contains("..."))
                    {
                        result.InvalidPaths.Add(inputPath);
                        AppendColoredText(outputBox, InjectPropertyValues(CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.WRITED_CODE_INVALID_MESSAGE, UST) + "\n", System.Drawing.Color.Red);
                        continue;
                    }

                    var inputParts = inputPath.Split([separator], StringSplitOptions.None);

                    var foreccurateMatch = validPaths.Contains(inputPath, StringComparer.OrdinalIgnoreCase);
                    // A path ending in Item never counts as an exact match here. If it is listed
                    // in validPaths, it comes out below as a warning, since replacing its last
                    // part with Item leaves it unchanged.
                    var isAlreadyItem = inputParts.Length > 0 && string.Equals(inputParts[^1], "Item", StringComparison.OrdinalIgnoreCase);

                    if (foreccurateMatch && !isAlreadyItem)
                    {
                        AppendColoredText(outputBox, InjectPropertyValues(CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.WRITED_CODE_VALID_MESSAGE, UST) + "\n", System.Drawing.Color.Green);
                        continue;
                    }

                    // Fallback: the last segment is replaced by Item and checked again. Example:
                    // "A<sep>B" with no exact match, while "A<sep>Item" is valid, gives a warning
                    // with ITEM_MATCH_PATH "A<sep>Item" and LAST_CODE_NAME "B". Single-segment
                    // paths skip this and are invalid.
                    if (inputParts.Length > 1)
                    {
                        var lastReplacedCode = inputParts[^1];
                        inputParts[^1] = "Item";
                        var alternativePath = string.Join(separator, inputParts);

                        if (validPaths.Contains(alternativePath, StringComparer.OrdinalIgnoreCase))
                        {
                            result.WarningPaths.Add(inputPath);
                            UST.TryAdd("ITEM_MATCH_PATH", alternativePath);
                            UST.TryAdd("LAST_CODE_NAME", lastReplacedCode);
                            AppendColoredText(outputBox, InjectPropertyValues(CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.WRITED_CODE_VALID_WITH_WARNINGS_MESSAGE, UST) + "\n", System.Drawing.Color.Orange);
                            continue;
                        }
                    }

                    result.InvalidPaths.Add(inputPath);
                    AppendColoredText(outputBox, InjectPropertyValues(CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.WRITED_CODE_INVALID_MESSAGE, UST) + "\n", System.Drawing.Color.Red);
                }

                // Warnings do not make the result invalid; only entries in InvalidPaths do.
                result.IsValid = result.InvalidPaths.Count == 0;
                return result;
            }

            private static void AppendColoredText(RichTextBox box, string text, System.Drawing.Color color)
            {
                // Collapsing the selection at the end makes SelectionColor apply to the text
                // appended next; resetting it afterwards keeps later appends in the box's
                // foreground colour.
                box.SelectionStart = box.TextLength;
                box.SelectionLength = 0;

                box.SelectionColor = color;
                box.AppendText(text);
                box.SelectionColor = box.ForeColor;
            }

            /// <summary>
            /// Sorts tags by outcome; valid tags are only written to the output box, not stored
            /// here.
            /// </summary>
            public class EditorValidationModel
            {
                public bool IsValid { get; set; }
                public string Message { get; set; } = string.Empty;
                public List<string> WarningPaths { get; set; } = [];
                public List<string> InvalidPaths { get; set; } = [];
            }
        }
    }
}
