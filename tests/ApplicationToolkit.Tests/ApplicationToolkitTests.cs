/*
 * xUnit tests for XMLSerializationHelper and ProductInfo: a small Settings object is written to a
 * string and to a temp file and read back, malformed text and a missing file must raise
 * ApplicationException that keeps the cause, and a new ProductInfo must have its defaults filled.
 */
using System;
using System.IO;
using Wellalor.ApplicationToolkit.Licensing;
using Wellalor.ApplicationToolkit.Utils;
using Xunit;

public class Settings
{
    public string Name;
    public int Count;
}

public class XMLSerializationHelperTests
{
    [Fact]
    public void SettingsRoundTripThroughStringDeclaresUtf8()
    {
        // The umlaut checks that non-ASCII text survives the round trip under the declared UTF-8
        // encoding.
        string xml = XMLSerializationHelper.SerializeToString(new Settings { Name = "Wände", Count = 3 });
        Assert.Contains("encoding=\"utf-8\"", xml);
        Settings back = XMLSerializationHelper.DeserializeFromString<Settings>(xml);
        Assert.Equal("Wände", back.Name);
        Assert.Equal(3, back.Count);
    }

    [Fact]
    public void FileIsCreatedThenOverwrittenWhole()
    {
        string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
        try
        {
            // The longer value goes first, so a second write that did not truncate the file would
            // leave trailing text behind.
            XMLSerializationHelper.SerializeToFile(new Settings { Name = new string('x', 500) }, file);
            XMLSerializationHelper.SerializeToFile(new Settings { Name = "short", Count = 7 }, file);
            Settings back = XMLSerializationHelper.DeserializeFromFile<Settings>(file);
            Assert.Equal("short", back.Name);
            Assert.Equal(7, back.Count);
        }
        finally
        {
            File.Delete(file);
        }
    }

    [Fact]
    public void FailuresKeepTheCause()
    {
        ApplicationException text = Assert.Throws<ApplicationException>(() => XMLSerializationHelper.DeserializeFromString<Settings>("<Settings>"));
        Assert.NotNull(text.InnerException);
        string missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
        // A fresh Guid name makes sure the file does not exist.
        ApplicationException file = Assert.Throws<ApplicationException>(() => XMLSerializationHelper.DeserializeFromFile<Settings>(missing));
        Assert.IsType<FileNotFoundException>(file.InnerException);
    }
}

public class ProductInfoTests
{
    [Fact]
    public void DefaultsComeFromAssemblyInfoAndResources()
    {
        ProductInfo info = new ProductInfo();
        Assert.False(string.IsNullOrEmpty(info.PrivacyPolicy));
        Assert.NotNull(info.Version);
        // CustomData1 is expected to default to the version's text.
        Assert.Equal(info.Version.ToString(), info.CustomData1);
    }
}
