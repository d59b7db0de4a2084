using SybeTia.CCLib.Helpers;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using UI = SybeTia.UserInterface.Models;
using Xunit;

// The sections' view models filter, sort and page through WPF collection views, and IssueEvents
// holds WPF images in a static field: neither loads under Mono. These tests run the section logic
// that does: the UI models of 010 and the 005/011 checks the filters and the new-issue form use.
public class UserInterfaceTests
{
    private static byte[] Signal(string colour) =>
        File.ReadAllBytes(Path.Combine(AppContext.BaseDirectory, "../../../../../010_SybeTiaUserInterface/src/Resources", colour + "_signal.png"));

    [Fact]
    public void LicenceSignalFollowsMaintenanceDaysLeft()
    {
        UI.License Licence(int days) => new UI.License { Product = Products_e.SOLIDWORKS, EndDate = DateTime.Now.AddDays(days).AddHours(1) };
        Assert.Equal(Signal("green"), Licence(90).SatusImageBytes);
        Assert.Equal(Signal("yellow"), Licence(45).SatusImageBytes);
        Assert.Equal(Signal("orange"), Licence(10).SatusImageBytes);
        Assert.Equal(Signal("red"), Licence(-5).SatusImageBytes);
    }

    [Fact]
    public void ToolFilterNeedsEveryWordAndKnowsFavourites()
    {
        var tool = new UI.Tool { ID = "T1", Title = "Export Drawings Dir", RequiredSWVersion = "2020", ModuleID = "ExportDrawingsDir", AssociatedSections = [ToolsSections_e.All, ToolsSections_e.Favourite] };
        Assert.True(tool.IsFavourite);
        Assert.True(GeneralsBase.DoesKeywordsAllMatchSearch(tool.GetSearchKeywords(), "draw exp"));
        Assert.False(GeneralsBase.DoesKeywordsAllMatchSearch(tool.GetSearchKeywords(), "draw pdf"));
        tool.AssociatedSections = [ToolsSections_e.All];
        Assert.False(tool.IsFavourite);
    }

    [Fact]
    public void IssueSearchCoversTitleAndDescription()
    {
        var issue = new UI.Issue { Title = "Crash on save", Description = "The assembly closes", RelatedProduct = Products_e.SOLIDWORKS, RequesterName = "Ana", PhoneContact = "+351 912345678" };
        Assert.True(GeneralsBase.DoesKeywordsAllMatchSearch(issue.GetSearchKeywords(), "save assembly"));
        Assert.False(GeneralsBase.DoesKeywordsAllMatchSearch(issue.GetSearchKeywords(), "drawing"));
    }

    [Fact]
    public void NewIssueFormPhoneAndEmailChecks()
    {
        var phone = PhoneNumberValidator.GetNumberCodeByString(PhoneNumberValidator.GetStringByNumber(CountryCallingCodes_e.Portugal, "912 345-678"));
        var result = PhoneNumberValidator.VerifyPhoneNumber(phone.Key, phone.Value);
        Assert.True(result.IsValid);
        Assert.Equal("+351 912345678", result.TreatedPhoneNumber);
        Assert.Equal("912 345 678", PhoneNumberValidator.FormatPhoneNumber("912345678", 3));
        Assert.False(PhoneNumberValidator.VerifyPhoneNumber(CountryCallingCodes_e.Portugal, "12 34").IsValid);
        Assert.False(PhoneNumberValidator.VerifyPhoneNumber(CountryCallingCodes_e.Undefined, "912345678").IsValid);
        Assert.True(EmailPreValidator.IsValidEmail("user@example.com"));
        Assert.False(EmailPreValidator.IsValidEmail("user@example"));
    }
}
