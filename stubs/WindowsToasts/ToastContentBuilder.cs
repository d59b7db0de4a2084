// Stand-in for the toast toolkit package Microsoft.Toolkit.Uwp.Notifications (content builder, buttons,
// arguments): it keeps what the callers add and writes it out as toast XML.
using System.Collections;
using System.Xml.Linq;

namespace Microsoft.Toolkit.Uwp.Notifications
{
    public enum ToastScenario
    {
        Default,
        Reminder
    }

    public enum ToastGenericAppLogoCrop
    {
        None
    }

    /// <summary>
    /// Activation arguments in the form "k=v;k2=v2"; '%', ';' and '=' inside keys and values are percent-encoded.
    /// </summary>
    public sealed class ToastArguments : IEnumerable<KeyValuePair<string, string>>
    {
        private readonly Dictionary<string, string> _pairs = new Dictionary<string, string>();

        public static ToastArguments Parse(string toParse)
        {
            var arguments = new ToastArguments();

            foreach (var part in (toParse ?? string.Empty).Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int eq = part.IndexOf('=');

                // A duplicate key throws, as a malformed string should.
                arguments._pairs.Add(Uri.UnescapeDataString(eq < 0 ? part : part.Substring(0, eq)), eq < 0 ? null : Uri.UnescapeDataString(part.Substring(eq + 1)));
            }

            return arguments;
        }

        internal void Set(string key, string value) => _pairs[key] = value;

        internal ToastArguments MergedWith(ToastArguments own)
        {
            var merged = new ToastArguments();

            foreach (var pair in _pairs.Concat(own._pairs))
            {
                merged.Set(pair.Key, pair.Value);
            }

            return merged;
        }

        public override string ToString() => string.Join(";", _pairs.Select(p => p.Value == null ? Escape(p.Key) : Escape(p.Key) + "=" + Escape(p.Value)));

        private static string Escape(string text) => text.Replace("%", "%25").Replace(";", "%3B").Replace("=", "%3D");

        public IEnumerator<KeyValuePair<string, string>> GetEnumerator() => _pairs.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public sealed class ToastButton
    {
        internal string Content { get; private set; } = string.Empty;

        internal ToastArguments Arguments { get; } = new ToastArguments();

        public ToastButton SetContent(string content)
        {
            Content = content;

            return this;
        }

        public ToastButton AddArgument(string key, string value)
        {
            Arguments.Set(key, value);

            return this;
        }
    }

    public sealed class ToastContent
    {
        private readonly string _xml;

        internal ToastContent(string xml)
        {
            _xml = xml;
        }

        public Windows.Data.Xml.Dom.XmlDocument GetXml()
        {
            var document = new Windows.Data.Xml.Dom.XmlDocument();

            document.LoadXml(_xml);

            return document;
        }
    }

    public sealed class ToastContentBuilder
    {
        private readonly ToastArguments _arguments = new ToastArguments();
        private readonly List<string> _texts = new List<string>();
        private readonly List<ToastButton> _buttons = new List<ToastButton>();
        private ToastScenario _scenario = ToastScenario.Default;
        private Uri _audio;
        private bool? _silent;
        private Uri _logo;
        private ToastGenericAppLogoCrop? _logoCrop;
        private string _logoAlternateText;

        public ToastContentBuilder AddArgument(string key, string value)
        {
            _arguments.Set(key, value);

            return this;
        }

        public ToastContentBuilder AddText(string text)
        {
            _texts.Add(text);

            return this;
        }

        public ToastContentBuilder SetToastScenario(ToastScenario scenario)
        {
            _scenario = scenario;

            return this;
        }

        public ToastContentBuilder AddAudio(Uri src, bool? loop = null, bool? silent = null)
        {
            _audio = src;
            _silent = silent;

            return this;
        }

        public ToastContentBuilder AddAppLogoOverride(Uri uri, ToastGenericAppLogoCrop? hintCrop = null, string alternateText = null)
        {
            _logo = uri;
            _logoCrop = hintCrop;
            _logoAlternateText = alternateText;

            return this;
        }

        public ToastContentBuilder AddButton(ToastButton button)
        {
            _buttons.Add(button);

            return this;
        }

        public ToastContent GetToastContent()
        {
            var binding = new XElement("binding", new XAttribute("template", "ToastGeneric"), _texts.Select(t => new XElement("text", t ?? string.Empty)));

            if (_logo != null)
            {
                binding.Add(new XElement("image", new XAttribute("placement", "appLogoOverride"), new XAttribute("src", _logo.OriginalString),
                    _logoCrop == null ? null : new XAttribute("hint-crop", _logoCrop.Value.ToString().ToLowerInvariant()),
                    _logoAlternateText == null ? null : new XAttribute("alt", _logoAlternateText)));
            }

            var toast = new XElement("toast", new XAttribute("launch", _arguments.ToString()), new XElement("visual", binding));

            if (_scenario != ToastScenario.Default)
            {
                toast.Add(new XAttribute("scenario", _scenario.ToString().ToLowerInvariant()));
            }

            if (_audio != null)
            {
                toast.Add(new XElement("audio", new XAttribute("src", _audio.OriginalString), _silent == null ? null : new XAttribute("silent", _silent.Value ? "true" : "false")));
            }

            if (_buttons.Count > 0)
            {
                // A button click also returns the toast's own arguments; the button's values win.
                toast.Add(new XElement("actions", _buttons.Select(b => new XElement("action", new XAttribute("content", b.Content ?? string.Empty), new XAttribute("arguments", _arguments.MergedWith(b.Arguments).ToString())))));
            }

            return new ToastContent(toast.ToString(SaveOptions.DisableFormatting));
        }
    }
}
