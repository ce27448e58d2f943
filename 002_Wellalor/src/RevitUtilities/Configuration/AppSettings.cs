/*
 * Loads a key/value configuration for a Revit add-in and resolves support-file paths relative to
 * the open project. LoadConfiguration must run first: it records the calling assembly's location,
 * picks the main configuration file, records the project's path and fills the shared static
 * settings collection. GetAppSettingsPath chooses the file from an admin file beside the assembly:
 * a project-parameter path, then an admin path, then the application config. LoadSettings follows
 * IMPORT: keys recursively through GetAbsolutePath, which searches upward from the project folder,
 * then the main config folder, then the assembly folder.
 */
#region References...

using System;
using System.IO;
using System.Reflection;
using System.Linq;
using System.Configuration;

using Autodesk.Revit.DB;
using Microsoft.VisualBasic.CompilerServices;

#endregion

namespace Wellalor.RevitUtilities.Configuration
{
    public class AppSettings
    {
        #region Constants...

        public const string AdminConfigExtension = ".admin.config";
        public const string ApplicationConfigExtension = ".application.config";

        /// <summary>
        /// Key prefix marking a setting whose value is a path to another configuration file to
        /// merge in. Keys are upper-cased before the test, so "import:Shared" also matches.
        /// </summary>
        public const string IMPORT_KEY = "IMPORT:";

        public const string ConfigKey_MCP = "MainConfigurationPath";
        public const string ConfigKey_ProjectParameterForMCP = "ProjectParameterForMCP";
        public const string ConfigKey_ProjectSupportDirectory = "ProjectSupportDirectory";

        public const string Error_Config = "The configuration file {0} couldn't be loaded.";
        public const string Error_MissingValue = "Missing value for the parameter {0} in the configuration file {1}.";
        public const string Error_InvalidValue = "Invalid value for the parameter {0} in the configuration file {1}.";
        public const string Error_MissingPath = "{0} couldn't be found";
        public const string Error_InvalidConfig = "Invalid configuration file";

        #endregion

        #region Fields...

        /// <summary>
        /// Set by LoadConfiguration from the calling assembly. AssemblyLocation, AssemblyName and
        /// both config-path helpers derive from it, so they depend on a prior load.
        /// </summary>
        private static string _currentAssemblyLocation = string.Empty;

        /// <summary>
        /// Starts empty, so GetConfigValue returns null before the first load. Each load replaces
        /// the whole collection.
        /// </summary>
        private static KeyValueConfigurationCollection _configurationCollection = new KeyValueConfigurationCollection();

        private static string _mainPath = string.Empty;
        private static string _projectPath = string.Empty;
        /// <summary>
        /// Filled from the admin ProjectSupportDirectory key; stays empty when that key is absent.
        /// </summary>
        private static string _supportPath = string.Empty;

        #endregion

        #region Properties...

        /// <summary>
        /// Subfolder probed under every ancestor of the project folder by GetAbsolutePath.
        /// </summary>
        public static string SupportPath
        {
            get
            {
                return _supportPath;
            }
        }

        public static string ProjectPath
        {
            get
            {
                return _projectPath;
            }
        }

        public static string MainPath
        {
            get
            {
                return _mainPath;
            }
        }

        #endregion

        #region Methods...

        public static string GetConfigValue(string key)
        {
            string result;

            // The key test is case-sensitive. A missing key yields null; a present one yields its
            // value with surrounding whitespace removed.
            if (!_configurationCollection.AllKeys.Contains(key))
            {
                result = null;
            }
            else
            {
                result = _configurationCollection[key].Value.Trim();
            }

            return result;
        }

        public static void LoadConfiguration(Document revitDoc, string defaultpath = null)
        {
            try
            {
                // Get the assembly path
                _currentAssemblyLocation = Assembly.GetCallingAssembly().Location;

                // Get the app's config path
                _mainPath = GetAppSettingsPath(revitDoc);

                // If the app's config doesn't exist
                if ((!File.Exists(_mainPath))
                    & (!string.IsNullOrEmpty(defaultpath)))
                {
                    // Set the path to the default configuration
                    if (!Path.IsPathRooted(defaultpath))
                    {
                        // A relative default is taken from the assembly folder, e.g.
                        // "Config\Default.config" becomes "<assembly
                        // folder>\Config\Default.config".
                        defaultpath = Path.Combine(Path.GetDirectoryName(_currentAssemblyLocation), defaultpath);
                    }
                    // If the default is missing too, _mainPath keeps the application config path,
                    // and the empty-collection check below rejects the load.
                    if (File.Exists(defaultpath))
                    {
                        _mainPath = defaultpath;
                    }
                }
                // With a null document, _projectPath keeps whatever an earlier call set.
                if (revitDoc != null)
                {
                    // Get project's file path
                    // In case the project is local User's project
                    var modelPath = revitDoc.IsWorkshared ? revitDoc.GetWorksharingCentralModelPath() : null;

                    // Not workshared, so the document's own path is used. It is empty for an
                    // unsaved document, which makes GetAbsolutePath skip its project search.
                    if (modelPath is null)
                    {
                        _projectPath = revitDoc.PathName;
                    }
                    else if (modelPath.ServerPath)
                    {
                        // Central model on a server: the server path is stored as is.
                        _projectPath = modelPath.CentralServerPath;
                    }
                    else
                    {
                        // In case the project is local Central Server project
                        _projectPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath);
                    }

                }

                // Load the configuration file
                _configurationCollection = LoadSettings(_mainPath);

                // This exception is caught below and wrapped like every other failure.
                if (_configurationCollection == null || _configurationCollection.Count == 0)
                {
                    throw new ApplicationException(Error_InvalidConfig);
                }
            }
            catch (Exception e)
            {
                // Every failure is rethrown as ConfigurationErrorsException naming _mainPath,
                // which holds whatever path was chosen before the failure.
                ProjectData.SetProjectError(e);
                Exception ex = e;
                throw new ConfigurationErrorsException(string.Format(Error_Config, _mainPath), ex);
            }
        }

        /// <summary>
        /// Gets the absolute path starting from a path identifying a file. Valid only if the path contains the backslash character to identify a file.
        /// </summary>
        /// <param name="path">Relative path to find</param>
        /// <returns>Absolute path containing the relative path value. Returns the input path if it was an absolute path.</returns>
        /// <exception cref="System.ApplicationException">Thrown if paths are not found</exception>
        public static string GetAbsolutePath(string path)
        {
            // If it is a relative path
            if (!Path.IsPathRooted(path))
            {
                // Get project folder assumes that path is the path or centralpath of the project
                string supportDirectory = string.Empty;

                // _projectPath is set before LoadSettings runs, so imports resolved during loading
                // already see the project folder.
                var projectDirectory = !string.IsNullOrEmpty(_projectPath) ? Path.GetDirectoryName(_projectPath) : string.Empty;


                // Probes each ancestor folder in turn. For project C:\A\B\p.rvt, support "Support"
                // and path "x.config": C:\A\B\Support\x.config, then C:\A\Support\x.config, then
                // C:\Support\x.config.
                while (!string.IsNullOrEmpty(projectDirectory))
                {
                    supportDirectory = Path.Combine(Path.Combine(projectDirectory, _supportPath), path);
                    projectDirectory = Path.GetDirectoryName(projectDirectory);

                    // Stops on the first hit or after the drive root, whose parent is null.
                    if (File.Exists(supportDirectory) | (projectDirectory == null))
                    {
                        break;
                    }
                }

                // If still not found
                if (!File.Exists(supportDirectory))
                {
                    // Get main configuration folder
                    supportDirectory = Path.Combine(Path.GetDirectoryName(_mainPath), path);

                    // Second fallback: the folder of the main configuration file.
                    if (File.Exists(supportDirectory) == false)
                    {
                        // Get assembly folder
                        supportDirectory = Path.Combine(AssemblyLocation(), path);

                        if (File.Exists(supportDirectory) == false)
                        {
                            // No candidate existed; the message names the original relative path.
                            throw new ApplicationException(string.Format(Error_MissingPath, path));
                        }
                    }
                }

                path = supportDirectory;
            }
            else if (!File.Exists(path))
            {
                // A rooted path is never searched for, only checked for existence and returned
                // unchanged.
                throw new ApplicationException(string.Format(Error_MissingPath, path));
            }

            return path;
        }

        /// <summary>
        /// Load the settings from the Admin configuration file
        /// </summary>
        private static KeyValueConfigurationCollection LoadAdminSettings()
        {
            // Admin file sits beside the assembly as "<assembly name>.admin.config".
            ExeConfigurationFileMap configfile = new ExeConfigurationFileMap();

            configfile.ExeConfigFilename = AdminConfigPath();
            System.Configuration.Configuration configs = null;
            KeyValueConfigurationCollection result;

            try
            {
                configs = ConfigurationManager.OpenMappedExeConfiguration(configfile, ConfigurationUserLevel.None);

                if (configs == null)
                {
                    result = null;
                }
                else
                {
                    result = configs.AppSettings.Settings;
                }
            }
            catch (Exception e)
            {
                // Any failure yields null, so a missing or broken admin file just sends
                // GetAppSettingsPath to the application config.
                ProjectData.SetProjectError(e);
                result = null;
                ProjectData.ClearProjectError();
            }

            return result;
        }

        /// <summary>
        /// Load the settings from a configuration file
        /// </summary>
        /// <param name="ConfigPath">Configuration file path</param>
        private static KeyValueConfigurationCollection LoadSettings(string ConfigPath)
        {
            // Map the file
            ExeConfigurationFileMap configfile = new ExeConfigurationFileMap();

            configfile.ExeConfigFilename = ConfigPath;

            System.Configuration.Configuration configs = default;

            // Unlike the admin loader, failures here propagate to LoadConfiguration's handler.
            configs = ConfigurationManager.OpenMappedExeConfiguration(configfile, ConfigurationUserLevel.None);

            if (configs == null)
            {
                throw new ApplicationException(string.Format(Error_MissingPath, ConfigPath));
            }

            // If setting values reference external setting files
            var configKeys = configs.AppSettings.Settings.AllKeys;

            // Iterates the key list captured before any merge, so keys added by imports are not
            // rescanned here; nested imports are handled by the recursive LoadSettings call.
            for (int i = 0; i <= configKeys.Length - 1; i++)
            {
                // Load the external settings
                if (configKeys[i].ToUpper().StartsWith(IMPORT_KEY))
                {
                    // Load the external settings
                    var externalSettings = LoadSettings(GetAbsolutePath(configs.AppSettings.Settings[configKeys[i]].Value));

                    // Add to the keys
                    foreach (KeyValueConfigurationElement importedKey in externalSettings)
                    {
                        // Overwrite existing settings
                        if (configs.AppSettings.Settings.AllKeys.Contains(importedKey.Key))
                        {
                            // An imported value replaces an existing one with the same key, so
                            // later imports win over earlier ones and over this file's own values.
                            // The IMPORT: key itself stays in the collection.
                            configs.AppSettings.Settings[importedKey.Key].Value = importedKey.Value;
                            continue;
                        }

                        configs.AppSettings.Settings.Add(importedKey);
                    }
                }
            }

            // Merged values live only in the in-memory configuration; nothing is saved back to
            // disk.
            return configs.AppSettings.Settings;
        }

        /// <summary>
        /// Returns the location of the current assembly
        /// </summary>
        private static string AssemblyLocation()
        {
            return Path.GetDirectoryName(_currentAssemblyLocation);
        }

        /// <summary>
        /// Returns the name of the current assembly
        /// </summary>
        private static string AssemblyName()
        {
            return Path.GetFileNameWithoutExtension(_currentAssemblyLocation);
        }

        /// <summary>
        /// Returns the path of the configuration file
        /// </summary>
        private static string AdminConfigPath()
        {
            // E.g. an assembly at C:\Addins\Tools.dll gives C:\Addins\Tools.admin.config.
            return Path.Combine(AssemblyLocation(), AssemblyName() + AdminConfigExtension);
        }

        /// <summary>
        /// Returns the path of the configuration file
        /// </summary>
        private static string ApplicationConfigPath()
        {
            // Same folder and name as the admin file, with .application.config instead.
            return Path.Combine(AssemblyLocation(), AssemblyName() + ApplicationConfigExtension);
        }

        /// <summary>
        /// Gets the settings file path
        /// </summary>
        private static string GetAppSettingsPath(Document revitDoc)
        {
            var adminSetting = LoadAdminSettings();

            if (adminSetting != null)
            {
                // The collection indexer returns null for an absent key.
                if (adminSetting[ConfigKey_ProjectSupportDirectory] != null)
                {
                    _supportPath = adminSetting[ConfigKey_ProjectSupportDirectory].Value;
                }

                if (adminSetting[ConfigKey_ProjectParameterForMCP] != null
                    & revitDoc != null)
                {
                    try
                    {
                        var parameterForMCP = adminSetting[ConfigKey_ProjectParameterForMCP].Value;
                        // A missing parameter or a non-string value ends in an exception that the
                        // catch below swallows, falling through to the admin path.
                        var projectMCP = revitDoc.ProjectInformation.LookupParameter(parameterForMCP).AsString();

                        // The project-parameter path wins only if the file actually exists.
                        if (File.Exists(projectMCP)) { return projectMCP; }
                    }
                    catch (Exception e)
                    {
                        ProjectData.SetProjectError(e);
                        ProjectData.ClearProjectError();
                    }
                }

                if (adminSetting[ConfigKey_MCP] != null)
                {
                    var adminMCP = adminSetting[ConfigKey_MCP].Value;
                    if (File.Exists(adminMCP)) { return adminMCP; }
                }
            }

            // Returned without an existence check; LoadConfiguration then applies its default-path
            // fallback.
            return ApplicationConfigPath();
        }

        #endregion
    }
}
