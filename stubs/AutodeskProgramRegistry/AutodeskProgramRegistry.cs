// Stand-in for the host's AutodeskProgramRegistry: lists the .addin files of the bundles (*.bundle folders) in the folder named by AUTODESK_BUNDLE_FOLDER, else in <CommonApplicationData>/Autodesk/ApplicationPlugins.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace AutodeskProgramRegistry
{
    /// <summary>What is asked for: a key, the OS type and the product version; this stand-in lists every bundle whatever they are.</summary>
    public class AutoDeskProgramReg
    {
        public AutoDeskProgramReg(string key, string osType, string version)
        {
        }
    }

    /// <summary>One manifest file found in a bundle.</summary>
    public class RevitProductData
    {
        public string FilePath { get; set; }
    }

    public class AutoDeskProgramRegBase
    {
        public List<RevitProductData> GetRevitProductFilePaths(AutoDeskProgramReg reg)
        {
            string folder = Environment.GetEnvironmentVariable("AUTODESK_BUNDLE_FOLDER");
            if (string.IsNullOrEmpty(folder))
                folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Autodesk", "ApplicationPlugins");
            if (!Directory.Exists(folder))
                return new List<RevitProductData>();
            return Directory.GetDirectories(folder, "*.bundle")
                .SelectMany(bundle => Directory.GetFiles(bundle, "*.addin", SearchOption.AllDirectories))
                .Select(file => new RevitProductData { FilePath = file })
                .ToList();
        }
    }
}
