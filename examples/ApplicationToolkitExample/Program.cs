// Reads product settings from an XML file with XMLSerializationHelper, writes them back to a string and a file,
// fills a ProductInfo from them and asks the licence server about the product through LicensingManager.
// With --wizard it also shows the LicenseWizard (needs a display).
using System;
using System.IO;
using System.Linq;
using Wellalor.ApplicationToolkit.Licensing;
using Wellalor.ApplicationToolkit.Utils;

public class ProductSettings
{
    public int ID;
    public string GUID, Name, Title, BuyNowUrl;
    public bool ShowBuyNowButton;
}

static class Program
{
    [STAThread]
    static int Main(string[] args)
    {
        bool wizard = args.Contains("--wizard");
        args = args.Where(a => a != "--wizard").ToArray();
        var path = args.Length > 0 ? args[0] : Path.Combine(AppContext.BaseDirectory, "Product.xml");
        var copy = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "ApplicationToolkitExample.Product.xml");

        // XML serialization: from a file, to a string and back, to a file and back
        var settings = XMLSerializationHelper.DeserializeFromFile<ProductSettings>(path);
        Console.WriteLine($"Read {path}: ID {settings.ID}, Name {settings.Name}, Title {settings.Title}");
        var xml = XMLSerializationHelper.SerializeToString(settings);
        Console.WriteLine($"As a string:\n{xml}");
        Console.WriteLine($"From the string: Name {XMLSerializationHelper.DeserializeFromString<ProductSettings>(xml).Name}");
        XMLSerializationHelper.SerializeToFile(settings, copy);
        Console.WriteLine($"Written to {copy} ({new FileInfo(copy).Length} bytes), read back: ID {XMLSerializationHelper.DeserializeFromFile<ProductSettings>(copy).ID}");

        // ProductInfo: defaults from the assembly info and resources, then the settings read above
        var info = new ProductInfo();
        Console.WriteLine($"ProductInfo defaults: Name {info.Name}, Title {info.Title}, Version {info.Version} ({info.MajorVersion}.{info.MinorVersion}), CustomData1 {info.CustomData1}");
        Console.WriteLine($"  privacy policy: {info.PrivacyPolicy.Split('\n')[0].Trim()}");
        info.ID = settings.ID; info.GUID = settings.GUID; info.Name = settings.Name; info.Title = settings.Title;
        info.BuyNowUrl = settings.BuyNowUrl; info.ShowBuyNowButton = settings.ShowBuyNowButton;
        Console.WriteLine($"ProductInfo: ID {info.ID}, GUID {info.GUID}, Name {info.Name}, Title {info.Title}, buy now {info.ShowBuyNowButton} {info.BuyNowUrl}");

        // Licensing: the licence server's answer for this product on this computer
        var lm = new LicensingManager(info);
        var v = lm.Validator;
        Console.WriteLine($"Licence of product {info.ID} on computer {lm.ComputerID}: evaluation {v.IsEvaluation}, subscription {v.IsSubscription}, expiry {(v.ExpiryDate == default ? "none" : v.ExpiryDate.ToShortDateString())}");

        if (wizard)
            using (var form = new LicenseWizard(lm)) form.ShowDialog();
        return 0;
    }
}
