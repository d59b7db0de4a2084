/*
 * Describes one typed, named setting whose value is kept only as JSON text in SerializedValue.
 * Reading Value deserializes that text according to Type and IsList, falling back to defaults such
 * as 0, an empty list or the first option when parsing fails. Writing Value serializes any object
 * back. GetView turns the property into WinForms controls, and the path editors' button runs
 * SelectPathBtnEvent. RefreshTitle fills the display title from a locales object, and ToString
 * returns it, so option lists show localized names.
 */
using SybeTia.CCLib.Const;
using Newtonsoft.Json;
using System.Windows.Forms;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Storage;
using Newtonsoft.Json.Linq;

namespace SybeTia.CCLib.Models
{
    /// <summary>
    /// Represents a property used for configuring and managing various types of data within the MCEngineering toolset.
    /// </summary>
    /// <remarks>The <see cref="MCProperty"/> class encapsulates metadata and value information for typed
    /// properties, supporting scenarios such as UI property binding, serialization, and dependency evaluation.
    /// Properties may be simple or support multiple values (lists), and can provide type-specific options or depend on
    /// other property states for conditional behavior. This class is designed to facilitate dynamic property
    /// management, especially when integrating with property editors, configuration systems, or serialization
    /// frameworks. Serialized values and type-based logic enable robust value parsing and control flow for complex
    /// property scenarios.</remarks>
    public partial class MCProperty
    {
        public string ID { get; set; } = Guid.NewGuid().ToString();
        public required string Name { get; set; }
        public required MCPropertyType_e Type { get; set; }
        public bool IsList { get; set; } = false;
        /// <summary>
        /// The other property is converted, given this ID and serialized, so every serialized field
        /// must match, including SerializedValue, Options and Dependencies. ID, Title and Value do
        /// not count. Returns false when the conversion yields null.
        /// </summary>
        public bool IsEqualTo(MCProperty other)
        {
            var mcPropertyFromOther = other.GetConvertedObject<MCProperty>();
            if (mcPropertyFromOther == null) return false;
            mcPropertyFromOther.ID = ID;
            return JsonConvert.SerializeObject(mcPropertyFromOther) == JsonConvert.SerializeObject(this);
        }

        /// <summary>
        /// Exactly the types that DeserializeListValue reads as lists. Any other type reads there
        /// as an empty string list.
        /// </summary>
        [JsonIgnore] public bool CanBeList => Type == MCPropertyType_e.OpenFilePath || Type == MCPropertyType_e.FolderPath || Type == MCPropertyType_e.Text || Type == MCPropertyType_e.IntNumber;
        /// <summary>
        /// Each read deserializes afresh, so changing a returned list does not change the property;
        /// assign Value again to store it. The setter serializes any object without checking Type.
        /// </summary>
        [JsonIgnore, ForceClean] public object Value
        {
            get => IsList ? DeserializeListValue() : DeserializeValue();
            set => SerializedValue = JsonConvert.SerializeObject(value);
        }
        public List<MCDAllowedSWObjectInstanceBlock_e> DecoderAllowedSWObjects { get; set; } = new List<MCDAllowedSWObjectInstanceBlock_e>();

        [JsonIgnore] public string Title { get; set; } = string.Empty;
        /// <summary>
        /// Under FilePathAllowedExtension, SelectPathBtnEvent passes Dependencies to the file
        /// dialog filter as the allowed extensions.
        /// </summary>
        public MCPropertyDependencyLogic_e DependencyLogic { get; set; } = MCPropertyDependencyLogic_e.And;
        public MCPropertyOptionsLogic_e OptionsLogic { get; set; } = MCPropertyOptionsLogic_e.Single;
        public List<MCProperty> Options { get; set; } = [];
        public List<string> Dependencies { get; set; } = [];
        public string SerializedValue { get; set; } = string.Empty;
        private object DeserializeListValue() => Type switch
        {
            MCPropertyType_e.Text or MCPropertyType_e.OpenFilePath or MCPropertyType_e.FolderPath => DeserializeStringList(),
            MCPropertyType_e.IntNumber => DeserializeIntList(),
            _ => new List<string>()
        };

        /// <summary>
        /// Boolean and the string types have no fallback, so malformed JSON makes the getter throw
        /// for them. Types with no case return the raw JSON text.
        /// </summary>
        private object DeserializeValue() => Type switch
        {
            MCPropertyType_e.Boolean => JsonConvert.DeserializeObject<bool>(SerializedValue),
            MCPropertyType_e.Text or MCPropertyType_e.OpenFilePath or MCPropertyType_e.SaveFilePath or MCPropertyType_e.FolderPath => JsonConvert.DeserializeObject<string>(SerializedValue) ?? string.Empty,
            MCPropertyType_e.IntNumber => DeserializeIntValue(),
            MCPropertyType_e.Double => DeserializeDoubleValue(),
            MCPropertyType_e.Option => DeserializeOptionValue(),
            _ => SerializedValue
        };

        /// <summary>
        /// Also accepts a single string, so a value stored before IsList was set still reads.
        /// ["a","b"] gives two items, "a" gives one, and blank or unreadable text gives an empty
        /// list.
        /// </summary>
        private List<string> DeserializeStringList()
        {
            try
            {
                return JsonConvert.DeserializeObject<List<string>>(SerializedValue) ?? new List<string>();
            }
            catch
            {
                try
                {
                    var singleValue = JsonConvert.DeserializeObject<string>(SerializedValue) ?? string.Empty;
                    return !string.IsNullOrWhiteSpace(singleValue) ? [singleValue] : [];
                }
                catch
                {
                    return new List<string>();
                }
            }
        }

        /// <summary>
        /// Falls back to a single number rounded and wrapped, so 3.7 gives [4]. Unreadable text, or
        /// a number outside the int range, gives an empty list.
        /// </summary>
        private List<int> DeserializeIntList()
        {
            try
            {
                return JsonConvert.DeserializeObject<List<int>>(SerializedValue) ?? new List<int>();
            }
            catch
            {
                try
                {
                    var singleValue = Convert.ToInt32(JsonConvert.DeserializeObject<double>(SerializedValue));
                    return [singleValue];
                }
                catch
                {
                    return new List<int>();
                }
            }
        }

        private int DeserializeIntValue()
        {
            try
            {
                // Parsing as double accepts decimal text, and Convert.ToInt32 rounds halves to
                // even: 2.5 gives 2 and 3.5 gives 4. Failure or overflow gives 0.
                return Convert.ToInt32(JsonConvert.DeserializeObject<double>(SerializedValue));
            }
            catch
            {
                return 0;
            }
        }

        private double DeserializeDoubleValue()
        {
            try
            {
                return JsonConvert.DeserializeObject<double>(SerializedValue);
            }
            catch
            {
                return 0.0;
            }
        }

        /// <summary>
        /// A serialized MCProperty is matched by Name and the Options instance itself is returned,
        /// or the first option if none matches. A plain string is kept only under SingleSuggestion.
        /// If Options is empty, First throws and the code ends at the fallback.
        /// </summary>
        private object DeserializeOptionValue()
        {
            try
            {
                // Try to deserialize as a full MCProperty first
                var optionProperty = JsonConvert.DeserializeObject<MCProperty>(SerializedValue);
                if (optionProperty != null)
                {
                    // Try to match with existing options
                    return Options.FirstOrDefault(prop => prop.Name == optionProperty.Name) ?? Options.First();
                }
            }
            catch
            {
                try
                {
                    // A free-text suggestion is kept as the typed string.
                    if (OptionsLogic == MCPropertyOptionsLogic_e.SingleSuggestion && JsonConvert.DeserializeObject<string>(SerializedValue) is string tmpSuggestion)
                        return tmpSuggestion;
                }
                catch
                {
                }
            }

            // When there are no options, callers still get an MCProperty: an empty Text property.
            return Options.FirstOrDefault() ?? new MCProperty { Name = string.Empty, Type = MCPropertyType_e.Text, Value = string.Empty };
        }

        /// <summary>
        /// The title label always comes first, then the editor for Type; a type with no case gets
        /// only the label. Nothing here writes edits back to Value.
        /// </summary>
        public List<Control> GetView(object locales)
        {
            var tmpControlList = new List<Control>();
            RefreshTitle(locales);
            tmpControlList.Add(new Label() { Text = Title, UseCompatibleTextRendering = false, AutoSize = true, Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleLeft });
            switch (Type)
            {
                case MCPropertyType_e.Boolean:
                    var checkBox = new CheckBox() { Dock = DockStyle.Fill };
                    if (Value is bool tmpBooValue) checkBox.Checked = tmpBooValue;
                    tmpControlList.Add(checkBox);
                    break;
                case MCPropertyType_e.OpenFilePath:
                case MCPropertyType_e.SaveFilePath:
                case MCPropertyType_e.FolderPath:
                    var textBox = new TextBox() { Text = Value.ToString(), Dock = DockStyle.Fill };
                    tmpControlList.Add(textBox);
                    // The tag carries the text box, so SelectPathBtnEvent knows which box to fill.
                    var button = new Button() { Text = "...", AutoSize = true, Dock = DockStyle.Top, Tag = new MCUIControlTag { ActionType = EventActionType_e.None, Data = textBox }, };
                    button.Click += SelectPathBtnEvent;
                    tmpControlList.Add(button);
                    break;
                case MCPropertyType_e.Text:
                    var comboBox2 = new ComboBox() { Text = Value.ToString(), Dock = DockStyle.Fill, };
                    tmpControlList.Add(comboBox2);
                    // Adds an editor button whose tag links this property and the combo box, with
                    // its image fetched from the configured server endpoint.
                    if (IsDecoderActive)
                    {
                        var editorButton = new Button() { Text = "📝📚", Image = ImageProcessor.GetImageFromUrl(StorageManager.Instance.CONFIGS.SERVER_ENDPOINT + "publicmedia/decoder/editor.png"), AutoSize = true, Dock = DockStyle.Top, Tag = new MCUIControlTag() { ActionType = EventActionType_e.None, Data = new MCDEditorInfo { PropertyInfo = this, ComboBoxTargetValue = comboBox2 } } };
                        tmpControlList.Add(editorButton);
                    }
                    break;
                case MCPropertyType_e.IntNumber:
                case MCPropertyType_e.Double:
                    var number = new NumericUpDown() { Dock = DockStyle.Fill, };
                    // If Value is not the matching scalar, such as a List<int> under IsList, the
                    // control keeps its defaults.
                    if (Type == MCPropertyType_e.IntNumber && Value is int tmpIntValue)
                    {
                        // The range is widened before Value is set because NumericUpDown rejects
                        // values outside Minimum and Maximum, which default to 0 and 100; a stored
                        // 250 would throw otherwise.
                        number.Minimum = int.MinValue;
                        number.Maximum = int.MaxValue;
                        number.Increment = 1;
                        number.Value = tmpIntValue;
                        number.DecimalPlaces = 0;
                    }
                    else
                    if (Type == MCPropertyType_e.Double && Value is double tmpDoubleValue)
                    {
                        number.Minimum = decimal.MinValue;
                        number.Maximum = decimal.MaxValue;
                        number.Increment = 0.01M;
                        number.Value = (decimal)tmpDoubleValue;
                        number.DecimalPlaces = 4;
                    }

                    tmpControlList.Add(number);
                    break;
                case MCPropertyType_e.Option:
                    var comboBox = new ComboBox() { Dock = DockStyle.Fill, };
                    // The items are the option objects themselves, displayed through ToString, so
                    // each option's title is refreshed. The option with the current value's Name
                    // is selected.
                    if (Value is MCProperty tmpOption)
                        foreach (var option in Options)
                        {
                            comboBox.Items.Add(option);
                            option.RefreshTitle(locales);
                            if (option.Name == tmpOption.Name)
                                comboBox.SelectedItem = option;
                        }
                    else
                    if (OptionsLogic == MCPropertyOptionsLogic_e.SingleSuggestion && Value is string tmpValueString)
                    {
                        foreach (var option in Options)
                        {
                            comboBox.Items.Add(option);
                            option.RefreshTitle(locales);
                        }

                        comboBox.Text = tmpValueString;
                    }
                    tmpControlList.Add(comboBox);
                    break;
            }
            return tmpControlList;
        }

        public void SelectPathBtnEvent(object sender, EventArgs e)
        {
            // Does nothing unless the sender is a button whose MCUIControlTag Data is a TextBox.
            // The dialog follows this Type, and cancelling leaves the text unchanged.
            if (sender is Button btnSender && btnSender.Tag is MCUIControlTag tmpTag && tmpTag.Data is TextBox tuiSender)
                if (Type == MCPropertyType_e.OpenFilePath)
                {
                    var openFileDialog = new OpenFileDialog() { Filter = TextUtil.GetSelectFilePathFilter(DependencyLogic == MCPropertyDependencyLogic_e.FilePathAllowedExtension ? Dependencies : []) };
                    var dialogResult = openFileDialog.ShowDialog();
                    if (dialogResult == DialogResult.OK) { tuiSender.Text = openFileDialog.FileName; }
                }
                else if (Type == MCPropertyType_e.SaveFilePath)
                {
                    var saveFileDialog = new SaveFileDialog() { Filter = TextUtil.GetSelectFilePathFilter(DependencyLogic == MCPropertyDependencyLogic_e.FilePathAllowedExtension ? Dependencies : []) };
                    var dialogResult = saveFileDialog.ShowDialog();
                    if (dialogResult == DialogResult.OK) { tuiSender.Text = saveFileDialog.FileName; }
                }
                else if (Type == MCPropertyType_e.FolderPath)
                {
                    var folderOpenFileDialog = new FolderBrowserDialog();
                    var dialogResult = folderOpenFileDialog.ShowDialog();
                    if (dialogResult == DialogResult.OK) { tuiSender.Text = folderOpenFileDialog.SelectedPath; }
                }
        }
        public override string ToString() => Title;

        /// <summary>
        /// Refreshes the Title property based on the provided locales object.
        /// </summary>
        /// <param name="updatedLocales">The locales object containing localized strings.</param>
        public void RefreshTitle(object updatedLocales)
        {
            // Keys are tried from most to least specific until one gives a non-empty result. For
            // Name "path" the keys are CONFIG_PATH_TITLE, PATH_TITLE and PATH, and the text PATH
            // itself is the last resort.
            Title = updatedLocales.GetPropertyValue("CONFIG_" + Name.ToUpper() + "_TITLE")?.ToString(); // FOR CONFIGS
            Title = string.IsNullOrEmpty(Title) ? updatedLocales.GetPropertyValue(Name.ToUpper() + "_TITLE")?.ToString() : Title; // IN ACTION DATA
            Title = string.IsNullOrEmpty(Title) ? updatedLocales.GetPropertyValue(Name.ToUpper())?.ToString() : Title; // OTHERS
            Title = string.IsNullOrEmpty(Title) ? Name.ToUpper() : Title;
        }
    }
}
