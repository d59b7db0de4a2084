using System.Collections;
using System.Reflection;
using System.Runtime.Serialization;
using Microsoft.Win32;
using SolidWorks.Interop.sldworks;
using SybeTia.Addin;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using Xunit;

namespace SybeTia.Addin.Tests;

public class AddinRegistrationTests
{
    [Fact]
    public void RegisterWritesTheAddinKeysAndUnregisterDeletesThem()
    {
        RegManager.SetPropValue(MCRegKey_e.AddinTitle, "old");

        MCAddin.RegisterFunction(typeof(MCAddin));

        foreach (var root in new[] { Registry.CurrentUser, Registry.LocalMachine })
        {
            using var key = root.OpenSubKey(RegManager.SWAddinKeyName);
            Assert.Equal("SybeTia", key?.GetValue("Title"));
            Assert.Equal("Addin By VALRITOR.COM", key?.GetValue("Description"));
            Assert.Equal(1, key?.GetValue(null));
        }
        using (var startup = Registry.CurrentUser.OpenSubKey(RegManager.SWAddinStartupKeyName))
            Assert.Equal(1, startup?.GetValue(null));
        using (var key = Registry.LocalMachine.OpenSubKey(RegManager.SWAddinKeyName))
            Assert.True(File.Exists((string)key!.GetValue("Icon Path 20")));
        Assert.Equal("", RegManager.GetPropValue(MCRegKey_e.AddinTitle));

        MCAddin.UnregisterFunction(typeof(MCAddin));

        Assert.Null(Registry.LocalMachine.OpenSubKey(RegManager.SWAddinKeyName));
        Assert.Null(Registry.CurrentUser.OpenSubKey(RegManager.SWAddinStartupKeyName));
    }

    [Fact]
    public void UnregisteringWhatIsNotRegisteredDoesNotFail()
    {
        MCAddin.UnregisterFunction(typeof(MCAddin));
        MCAddin.UnregisterFunction(typeof(MCAddin));

        Assert.Null(Registry.LocalMachine.OpenSubKey(RegManager.SWAddinKeyName));
    }
}

public class AddinDocumentTests
{
    [Fact]
    public void ClosingADocumentUntracksIt()
    {
        var app = new SldWorks();
        // The add-in as ConnectToSW leaves it; its constructor makes the WPF interface, which Mono has not.
        var addin = (MCAddin)FormatterServices.GetUninitializedObject(typeof(MCAddin));
        typeof(MCAddin).GetField("openDocs", BindingFlags.NonPublic | BindingFlags.Instance)!.SetValue(addin, new Hashtable());
        typeof(MCAddin).GetProperty(nameof(MCAddin.SWInstance))!.SetValue(addin, app);
        var part = app.AddDocument(new PartDoc(Path.Combine(Path.GetTempPath(), "Bracket.SLDPRT")));
        var drawing = app.AddDocument(new DrawingDoc(Path.Combine(Path.GetTempPath(), "Bracket.SLDDRW")));
        addin.AttachEventsToAllDocuments();
        Assert.Equal(2, addin.OpenDocs.Count);

        app.CloseDoc(part.GetPathName());

        Assert.False(addin.OpenDocs.Contains(part));
        Assert.True(addin.OpenDocs.Contains(drawing));
    }
}
