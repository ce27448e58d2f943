/*
 * Locates a settings file, loads its appSettings into one key/value collection and resolves
 * relative paths named in it. The constructor picks the main file in one of two ways: through a
 * project-information text parameter that points to an admin config whose key names the main file,
 * or else as an '.application.config' beside the assembly. The project path is set before loading
 * because LoadSettings resolves 'IMPORT:' keys through GetAbsolutePath. GetAbsolutePath searches
 * the project folder, the main file's folder and the assembly folder in that order. Resolved admin
 * paths are cached per user in a tab-separated file, and GetConfigValue, SetConfigValue and Save
 * work on the loaded configuration.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.IO;
using System.Configuration;
using System.Linq;
using System.Reflection;

using Autodesk.Revit.DB;

#endregion

namespace Wellalor.RevitUtilities.Configuration
{
    // ****************************************************************************************
    // Refactored code for reuse
    // Can be referenced in other assemblies to give access to project and main settings. 
    // Access checks to make sure files exists or it throws an ApplicationException
    // It also checks whether the current project is workshared on a server
    // and saves the project path so it can be reused by other functions and calls 
    // The main configuration file can be chosen based on a project parameter
    // ****************************************************************************************

    public class AppSettingsBase
    {

        #region Variables

        /// <summary>
        /// Full path of the assembly that declares the runtime type, so a subclass in another
        /// assembly finds its own folder and default config; GetAssemblyLocation and
        /// GetApplicationConfigPath build on it.
        /// </summary>
        private readonly string _currentAssemblyLocation;

        private readonly string _mainPath;
        /// <summary>
        /// Optional override of the default config file's base name; null or empty falls back to
        /// the assembly file name.
        /// </summary>
        private readonly string _assemblyname;
        /// <summary>
        /// Central model path for workshared documents, otherwise the document's own path; its
        /// folder is the first place GetAbsolutePath searches, and an empty value skips it.
        /// </summary>
        private readonly string _projectPath;
        /// <summary>
        /// Configuration object kept by the outermost LoadSettings call; Save writes through it.
        /// </summary>
        private System.Configuration.Configuration _configuration;

        /// <summary>
        /// Per-user cache of admin paths already resolved, one pair per line of parameter path and
        /// resolved file, read by GetCachedMappingPath and rewritten by CacheMappingPath.
        /// </summary>
        private readonly string FileForCachedMappingPath = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Wellalor", "Revit", "genericpaths.txt");

        #endregion

        #region properties
        /// <summary>
        /// Starts empty and is replaced in the constructor by the merged appSettings of the main
        /// file and its imports, taken from the same configuration object that Save writes.
        /// </summary>
        private KeyValueConfigurationCollection _configurationCollection = new KeyValueConfigurationCollection();

        public string MainPath
        {
            get { return _mainPath; }
        }
        #endregion
        #region methods
        /// <summary>
        /// Returns the trimmed value of key. A missing key gives null when isOptionalkey is true
        /// and otherwise throws ApplicationException naming the key; the test uses LINQ Contains on
        /// AllKeys, an exact case-sensitive string match.
        /// </summary>
        public string GetConfigValue(
            string key, bool isOptionalkey = false)
        {

            return _configurationCollection.AllKeys.Contains(key)
                ? _configurationCollection[key].Value.Trim() : isOptionalkey ? null : throw new ApplicationException(
                                                 string.Format(
                                                     "{0} couldn't be found in the configuration",
                                                     key));
        }
        #endregion
        #region methods
        /// <summary>
        /// Changes the value of an existing key in memory only; nothing reaches disk until Save. A
        /// missing key is never added: it is ignored when isOptionalkey is true and otherwise
        /// raises ApplicationException.
        /// </summary>
        public void SetConfigValue(
            string key, string value, bool isOptionalkey = false)
        {

            if (_configurationCollection.AllKeys.Contains(key))
            {
                _configurationCollection[key].Value = value;

            }
            else if (!isOptionalkey)
            {
                throw new ApplicationException(
                    string.Format(
                        "{0} couldn't be found in the configuration",
                        key));
            }
        }
        #endregion
        /// <summary>
        /// Passes no project parameter, so GetAppSettingsPath goes straight to the default
        /// '&lt;assembly name&gt;.application.config' beside the assembly, which must exist.
        /// </summary>
        public AppSettingsBase(Document revitDoc
            , string assemblyname = null) : this(revitDoc, null, null, false, assemblyname)
        { }

        /// <summary>
        /// adminCPParameter names a project-information text parameter holding admin config paths,
        /// mainCPKeyname is the key in that admin file naming the main config, and noDefaultPath
        /// forbids falling back to the default file when no admin path resolves. The main path and
        /// project path are set before LoadSettings because imports are resolved against both.
        /// </summary>
        public AppSettingsBase(Document revitDoc
            , string adminCPParameter
            , string mainCPKeyname
            , bool noDefaultPath = false
            , string assemblyname = null
            )
        {

            // Obtiene la ruta la cual esta la dll para buscar los parámetros en ella
            _currentAssemblyLocation = Assembly.GetAssembly(GetType()).Location;

            _assemblyname = assemblyname;

            // Obtiene la ruta del archivo de configuración que tiene los comandos
            _mainPath = GetAppSettingsPath(revitDoc, adminCPParameter, mainCPKeyname, noDefaultPath);

            // Obtiene la ruta del proyecto

            if (revitDoc != null)
            {

                // Only workshared documents have a central model path; for others, or when none is
                // returned, the document's own file path is used.
                var modelPath = revitDoc.IsWorkshared ? revitDoc.GetWorksharingCentralModelPath() : null;

                if (modelPath != null)
                {
                    // Server-hosted central models keep their server path; file-based ones are
                    // converted to a normal file path.
                    if (modelPath.ServerPath)
                    {
                        _projectPath = modelPath.CentralServerPath;
                    }
                    else
                    {
                        _projectPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath);
                    }
                }
                else
                {
                    // A document that has never been saved can have an empty path here;
                    // GetAbsolutePath then skips the project folder.
                    _projectPath = revitDoc.PathName;
                }
            }

            // Obtiene los parámetros del archivo en el servidor, si es que exiten
            _configurationCollection = LoadSettings(_mainPath);

            // A file that exists but holds no appSettings keys is still rejected.
            if (_configurationCollection == null || _configurationCollection.Count == 0)
            {
                throw new ApplicationException("Invalid configuration file");
            }
        }

        // Obtiene la ruta completa de la ruta indicada en el archivo de configuración de manera inteligente
        public string GetAbsolutePath(string path, bool isDirectory = false)
        {

            // Relative paths are tried against the project's folder, the main config folder and
            // the assembly folder, in that order, and the first existing match wins; e.g.
            // lib\a.txt with project C:\P\m.rvt checks C:\P\lib\a.txt first. Rooted paths must
            // exist as given, and any failure throws ApplicationException.
            string dwgpath = string.IsNullOrEmpty(_projectPath) ? string.Empty : Path.GetDirectoryName(_projectPath);

            var searchList = new List<string>
                        {
                        dwgpath,
                            Path.GetDirectoryName(_mainPath),
                            GetAssemblyLocation()
                        };

            // Subfolder search is off here, so a missing rooted path fails instead of being looked
            // up in subfolders.
            return GetAbsolutePathFromList(path, searchList, isDirectory);

        }

        /// <summary>
        /// Saves this instance.
        /// </summary>
        public void Save()
        {

            // Writes the configuration object loaded by LoadSettings for the main file back to
            // that file.
            _configuration.Save();
        }

        // Obtiene la ruta absoluta a partir de la lista de rutas que se le pase.
        private string GetAbsolutePathFromList(string path, IList<string> searchlist, bool isDirectory, bool throwException = true, bool searchInSubFolders = false)
        {

            // Environment variables are expanded first, e.g. %APPDATA%\x.config. A relative path
            // is joined to each non-empty search folder in turn; with a null list it is never
            // found. A rooted path must exist as given unless searchInSubFolders is set for a
            // file; then its folder and all visible subfolders are searched for that file name and
            // the first hit is used. On failure the method throws ApplicationException, or returns
            // null when throwException is false.
            var isPathvalid = false;
            path = Environment.ExpandEnvironmentVariables(path);

            if (!Path.IsPathRooted(path))
            {

                var sRealpath = string.Empty;

                if (searchlist != null)
                {
                    foreach (string sPath in searchlist)
                    {
                        if (!string.IsNullOrEmpty(sPath))
                        {
                            sRealpath = Path.Combine(sPath, path);
                            // isDirectory decides whether a folder or a file must exist at the
                            // candidate.
                            if (isDirectory ? Directory.Exists(sRealpath) : File.Exists(sRealpath))
                            {
                                isPathvalid = true;
                                break;
                            }

                        }
                    }
                }

                // sRealpath holds the last candidate tried even when none matched, so path is only
                // replaced after a match.
                if (isPathvalid)
                {
                    path = sRealpath;
                }

            }
            else if (isDirectory ? Directory.Exists(path) : File.Exists(path))
            {
                isPathvalid = true;
            }
            else if (searchInSubFolders && !isDirectory)
            {
                // E.g. a missing C:\Cfg\admin.config makes C:\Cfg and its subfolders be searched
                // for admin.config.
                var sPathname = Path.GetDirectoryName(path);
                if (Directory.Exists(sPathname))
                {
                    var sFilename = Path.GetFileName(path);
                    var files = FindAccessableFiles(sPathname, sFilename, true);
                    // Only the first match of the lazy sequence is used.
                    if (files.Count() > 0)
                    {
                        isPathvalid = true;
                        path = files.First();
                    }
                }
            }

            if (!isPathvalid)
            {
                if (throwException)
                {

                    // The message names the expanded path, which for an unmatched relative path is
                    // still relative.
                    throw new ApplicationException(
                        string.Format("{0} could not be found", path));
                }
                else
                {
                    return null;
                }
            }

            return path;
        }

        /// <summary>
        /// Lists files matching file_pattern under path, lazily. A path that is itself a file is
        /// returned alone, a missing path gives an empty sequence, and hidden folders are skipped
        /// together with everything below them. With recurse, each subfolder is searched the same
        /// way and its results follow the folder's own files.
        /// </summary>
        private IEnumerable<string> FindAccessableFiles(string path, string file_pattern, bool recurse)
        {

            string[] paths = { };
            if (File.Exists(path))
            {

                return new string[] { path };
            }
            else if (Directory.Exists(path))
            {

                var current_folder = new DirectoryInfo(path);

                if ((current_folder.Attributes & FileAttributes.Hidden) != 0)
                {
                    return paths;
                }

                var files = current_folder.EnumerateFiles(file_pattern);

                var len_files = files.Count();
                var results =
                    Enumerable.Range(0, len_files).Select(
                        i =>
                        {
                            // Each file is read by index, so an access error on one entry yields
                            // null, which the Where below drops, instead of aborting the whole
                            // listing.
                            string sresult = null;
                            try
                            {
                                sresult = files.ElementAt(i).FullName;

                            }
                            catch (UnauthorizedAccessException) { }
                            catch (InvalidOperationException) { }

                            return sresult;
                        }).Where(sresult => sresult != null);

                if (!recurse)
                {
                    return results;
                }

                var directories = current_folder.EnumerateDirectories("*");
                var len_dir = directories.Count();
                var sub_dirs = Enumerable.Range(0, len_dir).SelectMany(
                    i =>
                    {
                        string sresult = null;

                        try
                        {
                            // A subfolder that can't be read contributes the empty array instead
                            // of stopping the search.
                            sresult = directories.ElementAt(i).FullName;
                            return FindAccessableFiles(sresult, file_pattern, recurse);
                        }
                        catch (UnauthorizedAccessException) { }
                        catch (InvalidOperationException) { }
                        return paths;
                    }
                    );

                return results.Concat(sub_dirs);

            }

            return paths;
        }

        // Carga la configuración del archivo administrador del servidor
        private KeyValueConfigurationCollection LoadAdminSettings(string filepath)
        {

            // Opens the admin file as an exe configuration; any failure gives null, which
            // GetAppSettingsPath reports as a missing key.
            ExeConfigurationFileMap map = new ExeConfigurationFileMap();
            map.ExeConfigFilename = filepath;
            System.Configuration.Configuration config = null;
            try
            {

                config = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);

                return config != null ? config.AppSettings.Settings : null;
            }

            catch
            {
                return null;
            }

        }

        // Carga la configuración del archivo de configuración especificado
        private KeyValueConfigurationCollection LoadSettings(string ConfigPath)
        {

            // Opens ConfigPath and merges in every file named by a key starting with 'IMPORT:' in
            // any case, e.g. key import:common with value common.config. Each import path is
            // resolved with GetAbsolutePath and loaded recursively, so its own imports are merged
            // first; its keys are added, or overwrite keys already present in this file. A missing
            // file throws ApplicationException.
            ExeConfigurationFileMap map = new ExeConfigurationFileMap();
            map.ExeConfigFilename = ConfigPath;

            var fileexists = File.Exists(ConfigPath);

            if (!fileexists)
            {

                throw new ApplicationException(
                string.Format("{0} could not be found", ConfigPath));

            }

            var configuration = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
            // AllKeys is read once, so keys merged in from an import are not revisited in this
            // loop; the recursive call has already expanded them.
            var keys = configuration.AppSettings.Settings.AllKeys;

            var len = keys.Length - 1;

            for (var i = 0; i <= len; i += 1)
            {

                var key = keys[i];

                if (key.ToUpper().StartsWith("IMPORT:"))
                {
                    var import_path = GetAbsolutePath( configuration.AppSettings.Settings[key].Value);
                    var import_keys = LoadSettings(import_path);

                    foreach (KeyValueConfigurationElement import_key in import_keys)
                    {
                        if (!configuration.AppSettings.Settings.AllKeys.Contains(import_key.Key))
                        {
                            configuration.AppSettings.Settings.Add(import_key);
                        }
                        else
                        {
                            configuration.AppSettings.Settings[import_key.Key].Value = import_key.Value;
                        }
                    }
                }
            }
            // Assigned after the loop, so when imports recurse the outermost file's configuration
            // is the one kept for Save.
            _configuration = configuration;
            return configuration.AppSettings.Settings;
        }

        // Obtiene la ruta de la dll
        private string GetAssemblyLocation()
        {

            return Path.GetDirectoryName(_currentAssemblyLocation);
        }

        // Obtiene el nombre de la dll
        private string GetAssemblyName()
        {

            // A non-empty assemblyname replaces the assembly's own file name, e.g. Shared instead
            // of Tools from Tools.dll.
            if (!string.IsNullOrEmpty(_assemblyname))
            {
                return _assemblyname;
            }
            else
            {
                return Path.GetFileNameWithoutExtension(_currentAssemblyLocation);
            }
        }

        // Obtiene la ruta del archivo de configuración por default
        private string GetApplicationConfigPath()
        {

            // E.g. C:\Addins\Tools.dll with no override gives C:\Addins\Tools.application.config.
            return Path.Combine(GetAssemblyLocation(), GetAssemblyName()) + ".application.config";
        }

        /// <summary>
        /// Returns the resolved file cached for a parameter path: the second column of the first
        /// line whose trimmed first column equals path exactly and whose file still exists. Lines
        /// without a tab, stale entries and a missing cache file all give null, which makes
        /// GetAppSettingsPath search again.
        /// </summary>
        private string GetCachedMappingPath(string path)
        {

            string realpath;
            if (File.Exists(FileForCachedMappingPath))
            {
                var paths = File.ReadAllLines(FileForCachedMappingPath);
                for (var i = 0; i < paths.Length; i++)
                {
                    var pathmap = paths[i];
                    var parts = pathmap.Split(Convert.ToChar(9));

                    if (parts.Count() > 1 && parts[0].Trim() == path
                        && File.Exists(parts[1]))
                    {
                        realpath = parts[1];
                        return realpath;
                    }
                }
            }
            realpath = null;
            return realpath;
        }
        /// <summary>
        /// Rewrites the whole cache file: every line whose trimmed first column equals path gets
        /// realpath as its second column, other lines are copied unchanged, and a new line is
        /// appended when none matched. The folder is created when the file does not exist yet, and
        /// any failure is rethrown as ApplicationException, which stops the constructor.
        /// </summary>
        private void CacheMappingPath(string path, string realpath)
        {

            try
            {
                var sb = new System.Text.StringBuilder();
                var pathsaved = false;

                if (File.Exists(FileForCachedMappingPath))
                {

                    var paths = File.ReadAllLines(FileForCachedMappingPath);
                    for (var i = 0; i < paths.Length; i++)
                    {
                        var pathmap = paths[i];
                        var parts = pathmap.Split(Convert.ToChar(9));

                        if (parts[0].Trim() == path)
                        {
                            pathsaved = true;
                            sb.AppendLine(parts[0] + "\t" + realpath);
                        }
                        else
                        {
                            sb.AppendLine(pathmap);
                        }
                    }
                }
                else
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(FileForCachedMappingPath));
                }

                if (!pathsaved)
                    sb.AppendLine(path + "\t" + realpath);

                File.WriteAllText(FileForCachedMappingPath, sb.ToString());

            }
            catch (Exception e)
            {

                throw new ApplicationException("Failed to save the path mapping to a cache file ", e);
            }
        }

        // Obtiene la ruta del archivo de configuración
        private string GetAppSettingsPath(Document revitDoc, string adminCPParameter, string mainCPKeyname, bool nodefaultpath)
        {

            var sResultPath = string.Empty;

            // The admin route runs only with a document and a parameter name. The parameter may
            // list several paths separated by ';', tried in order, each taken from the cache or
            // else searched as a rooted path including subfolders. The first one that resolves
            // decides: its admin file must contain mainCPKeyname, whose value is resolved against
            // the admin file's folder, or the call throws and later paths are not tried. If none
            // resolves, noDefaultPath throws, otherwise the default file is used.
            if (revitDoc != null && !string.IsNullOrEmpty(adminCPParameter))
            {
                var servernameparameter = revitDoc.ProjectInformation.LookupParameter(adminCPParameter);

                // To support some legacy projects where the parameter was different
                if (servernameparameter == null && (adminCPParameter.CompareTo("RevitToolboxPath") == 0))
                {
                    servernameparameter = revitDoc.ProjectInformation.LookupParameter("dspToolsPath");
                }

                // A missing, non-text or blank parameter throws ApplicationException instead of
                // falling back to the default file.
                if (servernameparameter != null && servernameparameter.StorageType == StorageType.String
                   && !string.IsNullOrWhiteSpace(servernameparameter.AsString()))
                {
                    var parampaths = servernameparameter.AsString().Split(";".ToCharArray());

                    for (var j = 0; j < parampaths.Length; j++)
                    {
                        var parampath = parampaths[j];

                        var adminPath = GetCachedMappingPath(parampath);
                        if(adminPath == null)
                        { 
                            // No search list is passed, so only rooted entries can resolve;
                            // relative ones give null and are skipped.
                            adminPath = GetAbsolutePathFromList(parampath, null, false, false, true);
                            if (!string.IsNullOrEmpty(adminPath))
                            {
                                // Only successful resolutions are cached.
                                CacheMappingPath(parampath, adminPath);
                            }
                        }

                        if (!string.IsNullOrEmpty(adminPath))
                        {
                            var configurationCollection = LoadAdminSettings(adminPath);
                            if (configurationCollection != null && configurationCollection[mainCPKeyname] != null)
                            {
                                var sSubpaths = configurationCollection[mainCPKeyname].Value;
                                // throwException is true, so a main file named by the admin key
                                // that cannot be found throws rather than falling back.
                                sResultPath = GetAbsolutePathFromList(sSubpaths, new List<string> { Path.GetDirectoryName(adminPath) }, false, true);
                                return sResultPath;
                            }
                            else
                            {
                                throw new ConfigurationErrorsException(string.Format("Key {0} not found in {1}", mainCPKeyname, adminPath));
                            }
                        }
                    }

                    if (nodefaultpath)
                    {
                        throw new ConfigurationErrorsException("No configuration file found");
                    }
                }
                else
                {
                    throw new ApplicationException(string.Format("Text Parameter {0} not found or it has no value ", adminCPParameter));
                }
            }

            // Obtiene la ruta del archivo de configuración por default
            sResultPath = GetApplicationConfigPath();
            // The default file must exist; otherwise ConfigurationErrorsException is thrown.
            if (File.Exists(sResultPath))
            {
                return sResultPath;
            }
            else
            {
                throw new ConfigurationErrorsException("No configuration file found");
            }

        }
    }
}
