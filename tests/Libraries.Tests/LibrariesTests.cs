using SolidWorks.Interop.sldworks;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Models.solidworksapi;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using Device = SybeTia.CCLib.Models.Device;
using SybeTia.Decoder;
using SybeTia.Decoder.Helper;
using SybeTia.Decoder.Models;
using Xunit;

public class DecoderTests
{
    private static MCDInstance_Model ModelOf(ModelDoc2 doc)
    {
        var decoderDoc = MCD_ObjectHelper.GenerateDoc(doc);
        return new MCDInstance_Model(new MCD_SW(new SWVersion(new SldWorks()), decoderDoc), decoderDoc);
    }

    [Fact]
    public void ResolvesDocumentPropertyAndEmptiesUnknownCodes()
    {
        var part = new PartDoc("/tmp/parts/Bracket.SLDPRT");
        part.Extension.CustomPropertyManager("").Add3("Material", 30, "Oak", 1);
        var model = ModelOf(part);

        Assert.Equal("Oak - Bracket.SLDPRT", MCD_ObjectHelper.Get_Decoded_Value("<SW:DOC:PROP:Material> - <SW:DOC:Title>", model));
        Assert.Equal("[]", MCD_ObjectHelper.Get_Decoded_Value("[<SW:DOC:NOPE>]", model));
        Assert.Throws<InvalidOperationException>(() => MCD_ObjectHelper.Get_Decoded_Value("<SW:DOC:Title", model));
    }
}

public class CCLibTests
{
    [Fact]
    public void RegManagerKeepsTypedValues()
    {
        RegManager.SetPropValue(MCRegKey_e.UpdateType, MCVersionType_e.Latest.ToString());
        RegManager.SetPropValue(MCRegKey_e.Favorites, new[] { "A1", "B2" });

        Assert.Equal(MCVersionType_e.Latest, RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType));
        Assert.Equal(new[] { "A1", "B2" }, RegManager.GetPropValue<string[]>(MCRegKey_e.Favorites));
    }

    [Fact]
    public void InjectPropertyValuesReplacesEachKey()
    {
        var text = LocalesManager.InjectPropertyValues("Property CPNAME of VIEW_NAME deleted", new() { { "CPNAME", "Mass" }, { "VIEW_NAME", "Front" } });
        Assert.Equal("Property Mass of Front deleted", text);
    }

    [Fact]
    public void SetValidSectionsGrantsOnlyLicensedSections()
    {
        var device = new Device();
        var loaded = new int[128];
        loaded[(int)Products_e.SOLIDWORKS] = 7;  // prime: granted
        loaded[(int)Products_e.SWOOD] = 9;       // not prime: refused
        var sections = new List<Section>
        {
            new() { Id = Sections_e.Tools, RequiredLicenses = [Products_e.SOLIDWORKS] },
            new() { Id = Sections_e.Licenses, RequiredLicenses = [Products_e.SWOOD] },
            new() { Id = Sections_e.Help, RequiredLicenses = [] },
        };

        device.SetValidSections(loaded, sections);

        Assert.True(device.SectionsAccess[Sections_e.Tools]);
        Assert.False(device.SectionsAccess[Sections_e.Licenses]);
        Assert.True(device.SectionsAccess[Sections_e.Help]);
        Assert.Equal(DeviceStatus_e.FullLicensed, device.Status);
        Assert.Equal(Sections_e.Tools, CGenerals.DefaultSection);
    }

    [Fact]
    public void SetValidSectionsWithoutGrantsNeedsLicence()
    {
        var device = new Device();
        device.SetValidSections(new int[128], [new() { Id = Sections_e.Tools, RequiredLicenses = [Products_e.SOLIDWORKS] }]);

        Assert.False(device.SectionsAccess[Sections_e.Tools]);
        Assert.Equal(DeviceStatus_e.CustomLicense, device.Status);
        Assert.Equal(Sections_e.Licenses, CGenerals.DefaultSection);
    }

    [Fact]
    public void OptionWithSuggestionKeepsTheTypedText()
    {
        var view = new MCProperty { Name = "JPEG_VIEW_TYPE", Type = MCPropertyType_e.Option, OptionsLogic = MCPropertyOptionsLogic_e.SingleSuggestion,
            Options = [new MCProperty { Name = "BACK", Type = MCPropertyType_e.Text, Value = "*Back" }] };

        view.Value = "*Custom";
        Assert.Equal("*Custom", view.Value);
        view.Value = view.Options[0];
        Assert.Equal("BACK", ((MCProperty)view.Value).Name);
    }
}

public class CLibTests
{
    [Fact]
    public void TrustedUrlValidatorAcceptsOwnHostsAndLoopbackOnly()
    {
        Assert.True(TrustedUrlValidator.IsTrusted("https://panel.sybetia.example/issue"));
        Assert.True(TrustedUrlValidator.IsTrusted("http://127.0.0.1:5080/api"));
        Assert.False(TrustedUrlValidator.IsTrusted("http://panel.sybetia.example/"));
        Assert.False(TrustedUrlValidator.IsTrusted("https://xsybetia.example/"));
        Assert.False(TrustedUrlValidator.IsTrusted("/relative/path"));
    }

    [Fact]
    public void MergeCopiesChangedValuesAndForceCleanedNulls()
    {
        var target = new Issue { Title = "Old title", Description = "Old description text", RequesterName = "Ann", PhoneContact = "+351 1", RelatedProduct = Products_e.SOLIDWORKS, TaskOrTicketTitle = "kept" };
        var source = new Issue { Title = "New title", Description = null!, RequesterName = "Bob", PhoneContact = "+351 1", RelatedProduct = Products_e.SOLIDWORKS, TaskOrTicketTitle = null!, EmailContact = "bob@example.com" };

        ObjectHelper.MergeDataToTarget(source, target);

        Assert.Equal("New title", target.Title);
        Assert.Equal("bob@example.com", target.EmailContact); // the target held none
        Assert.Equal("Bob", target.RequesterName);
        Assert.Null(target.Description);          // [ForceClean]: a null clears it
        Assert.Equal("kept", target.TaskOrTicketTitle); // no ForceClean: a null leaves it
    }

    [Fact]
    public void IntDistancesHoldPointsFarApart()
    {
        Assert.Equal(50000, MCIntVector3.Distance(new MCIntVector3(0, 0, 0), new MCIntVector3(50000, 0, 0)));
        Assert.Equal(50000, MCIntVector4.Distance(new MCIntVector4(0, 0, 0, 0), new MCIntVector4(0, 0, 0, 50000)));
    }

    [Fact]
    public void OverlayIsScaledIntoItsCorner()
    {
        // A 2x2 overlay, red on the left and blue on the right, enlarged to 3x3 in the 3x7
        // top-right area of a 10x10 background.
        byte[] red = [255, 0, 0, 255], blue = [0, 0, 255, 255];
        var overlay = new ImageProcessor.ImageData { Width = 2, Height = 2, Pixels = [.. red, .. blue, .. red, .. blue] };
        var background = new ImageProcessor.ImageData { Width = 10, Height = 10, Pixels = new byte[400] };

        var result = ImageProcessor.OverlayImagesSimpleCorner(background, overlay);

        // The result's alpha byte is the background's, so only the colour is compared.
        IEnumerable<byte> Pixel(int x, int y) => result.Skip((y * 10 + x) * 4).Take(3);
        Assert.Equal(red.Take(3), Pixel(7, 2));
        Assert.Equal(blue.Take(3), Pixel(9, 2));
    }

    [Fact]
    public void ParallelIsWithinTheToleranceInDegrees()
    {
        var x = new MCVector3(1, 0, 0);
        double Rad(double deg) => deg * Math.PI / 180.0;

        Assert.Equal(MCVectorRelation_e.Parallel, x.RelationTo(new MCVector3(Math.Cos(Rad(0.5)), Math.Sin(Rad(0.5)), 0)));
        Assert.Equal(MCVectorRelation_e.Oblique, x.RelationTo(new MCVector3(Math.Cos(Rad(5)), Math.Sin(Rad(5)), 0)));
    }
}
