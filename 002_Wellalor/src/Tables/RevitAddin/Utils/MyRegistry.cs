/*
 * Keeps the add-in's process-wide state in static fields: the Revit application handles, the
 * active project document, parameter elements and phase filters read from it, per-category
 * attribute caches and lazily built selection lists. Initialize must succeed before members that
 * read the active document are used, and each successful run clears the caches that depend on that
 * document so they are rebuilt for it. InitConfiguration registers serializable types and copies
 * paths and versions into GlobalRegistry. LoadConfiguration and SaveConfiguration move global
 * settings between an XML file in a per-Revit-version app data folder and the in-memory settings,
 * while the CustomData methods carry element image options inside a document's saved data. Logging
 * comes from a log4net.config beside the assembly, or else a rolling file appender is built in
 * code.
 */
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using log4net;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.ApplicationToolkit.Licensing;
using Wellalor.RevitUtilities.Extensions;
using Wellalor.RevitUtilities.Utils;
using Wellalor.Tables.Configuration;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Configuration;
using Wellalor.Tables.RevitAddin.Dialogs;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.Utils;
using Wellalor.Tables.RevitAddin.Data;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;


namespace Wellalor.Tables.RevitAddin.Utils
{
    /// <summary>
    /// Static-only holder; every member is shared across the whole Revit session, so any command
    /// that changes a field changes it for all later commands.
    /// </summary>
    public sealed class MyRegistry
    {
        /// <summary>
        /// Logger named after this class; used below to record failures while loading or saving the
        /// configuration file.
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

        /// <summary>
        /// Per-category attribute caches keyed by BuiltInCategory. Initialize clears this
        /// dictionary and the type-attribute one below, but not the two fix-parameter dictionaries,
        /// so those keep their entries across calls to Initialize.
        /// </summary>
        public static Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>> AvailableAttributePerCategory = new Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>>();
        public static Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>> AvailableTypeAttributePerCategory = new Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>>();
        public static Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>> AvailableFixParameterPerCategory = new Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>>();
        public static Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>> AvailableFixTypeParameterPerCategory = new Dictionary<Autodesk.Revit.DB.BuiltInCategory, List<ObjectAttribute>>();

        public static Dictionary<long, string> NullTextDict = new Dictionary<long, string>();
        /// <summary>
        /// Filled by Initialize with parameter elements that are bound in the document and whose
        /// runtime type is exactly ParameterElement.
        /// </summary>
        public static List<ParameterElement> ProjectParameterElements;
        /// <summary>
        /// Filled by Initialize with bound parameter elements whose runtime type is exactly
        /// SharedParameterElement.
        /// </summary>
        public static List<SharedParameterElement> SharedParameterElements;
        /// <summary>
        /// One external event for the whole add-in, created when the class is first used; raising
        /// it runs APIExternalEventHandler.
        /// </summary>
        public static ExternalEvent ExEvent = ExternalEvent.Create(new APIExternalEventHandler());

        /// <summary>
        /// Preview bitmaps keyed by a long id; emptied on each successful Initialize.
        /// </summary>
        public static Dictionary<long, Bitmap> ElementTypePreviewImages = new Dictionary<long, Bitmap>();

        /// <summary>
        /// Snapshot of the element selection taken in Initialize; later selection changes in Revit
        /// do not update it.
        /// </summary>
        public static ICollection<ElementId> SelectedElmenetIds;

        public static bool CheckUpdateOnStartup = true;

        /// <summary>
        /// Set from outside this class. Initialize returns false while it is null or invalid.
        /// </summary>
        public static UIApplication UIApplication;
        /// <summary>
        /// Set from outside this class. GetLicenseManager and InitConfiguration read its version
        /// data, so it must be set before either is called.
        /// </summary>
        public static ControlledApplication ControlledApplication;
        /// <summary>
        /// Rebuilt by Initialize, sorted by name.
        /// </summary>
        public static List<PhaseFilter> PhaseFilters = new List<PhaseFilter>();
        public static RevitWindow CurrentRevitWindow = (RevitWindow)null;
        public static RevitMainForm ApplicationWindow = (RevitMainForm)null;
        public static ModelessHelper ModelessHelper = (ModelessHelper)null;
        public static ModelessCommand ModelessCommand = new ModelessCommand();
        public static bool InExternalEventHandler = false;
        /// <summary>
        /// Written only by Initialize, and only for a valid non-family document; a failed
        /// Initialize leaves the previous value in place.
        /// </summary>
        private static UIDocument _activeUIDocument = (UIDocument)null;

        //Licensing
        public static bool ShowLicenseExpirationWarning = true;
        /// <summary>
        /// Created on first call to GetLicenseManager and then reused.
        /// </summary>
        private static LicensingManager _licenseManager = (LicensingManager)null;
        /// <summary>
        /// Lazy cache behind MapWarningToRating; Initialize resets it to null so the mapping file
        /// is read again.
        /// </summary>
        private static Dictionary<Guid, string> _mapWarningToRating = null;

        /// <summary>
        /// Read-only view of the document chosen by the last successful Initialize; null before
        /// that.
        /// </summary>
        public static UIDocument ActiveUIDocument
        {
            get => MyRegistry._activeUIDocument;
        }

        /// <summary>
        /// Builds the licensing manager once from fixed product data plus the current license key
        /// setting, the add-in version, and the Revit version name and language. A license key
        /// changed in settings later is not seen by the cached instance.
        /// </summary>
        public static LicensingManager GetLicenseManager()
        {
            if (MyRegistry._licenseManager == null)
            {
                ProductInfo productInfo = new ProductInfo();
                productInfo.ID = 3;
                productInfo.GUID = "<PRODUCT_GUID>";
                productInfo.PublicKey = "<PUBLIC_KEY>";
                productInfo.RsaPublicKey = "<RSA_PUBLIC_KEY>";
                productInfo.Image = My.Resources.Resources.Icon_Tables_for_Revit_32x32;
                productInfo.DefaultTrialKey = "<DEFAULT_TRIAL_KEY>";
                productInfo.LicenseKey = ApplicationSettings.Default.AppLicenseKey;
                productInfo.ShowBuyNowButton = true;
                productInfo.BuyNowUrl = "https://www.vendor.example/tables/";
                productInfo.CustomData1 = My.MyProject.Application.Info.Version.ToString();
                productInfo.CustomData2 = MyRegistry.ControlledApplication.VersionName;
                productInfo.CustomData3 = MyRegistry.ControlledApplication.Language.ToString();
                ProductInfo info = productInfo;
                MyRegistry._licenseManager = new LicensingManager(info);
            }
            return MyRegistry._licenseManager;
        }

        /// <summary>
        /// Reads the warning mapping file once and caches the result. Each line is split on ';'. A
        /// line such as "&lt;guid&gt;;High" maps that Guid to "High". Lines with fewer than two
        /// fields or a first field that is not a Guid are skipped, and fields after the second are
        /// ignored. When a Guid repeats, the first line wins. A missing file gives an empty
        /// dictionary that stays cached until Initialize resets it.
        /// </summary>
        public static Dictionary<Guid, string> MapWarningToRating
        {
            get
            {
                if (MyRegistry._mapWarningToRating == null)
                {
                    MyRegistry._mapWarningToRating = new Dictionary<Guid, string>();
                    if (File.Exists(My.MySettingsProperty.Settings.GlobalSettings.WarningMappingFile))
                    {
                        string[] strArray = File.ReadAllLines(My.MySettingsProperty.Settings.GlobalSettings.WarningMappingFile);
                        int index = 0;
                        while (index < strArray.Length)
                        {
                            // Splits on the single character ';'.
                            string[] sourceArray = strArray[index].Split(";".ToArray<char>());
                            if (sourceArray.Count<string>() >= 2)
                            {
                                string strA = sourceArray[0];
                                Guid key;
                                if (Guid.TryParse(strA, out key))
                                {
                                    string str = sourceArray[1];
                                    if (!MyRegistry._mapWarningToRating.ContainsKey(key))
                                        MyRegistry._mapWarningToRating.Add(key, str);
                                }
                            }
                            checked { ++index; }
                        }
                    }
                }
                return MyRegistry._mapWarningToRating;
            }
        }

        private static IEnumerable<TextObject> _bindingTypeSelection;
        /// <summary>
        /// Two choices for parameter binding: the instance label carries false and the type label
        /// carries true. The list is built once, and Initialize never resets it.
        /// </summary>
        public static IEnumerable<TextObject> GetBindingTypeSelection(){
            List<TextObject> source;
            if (MyRegistry._bindingTypeSelection == null)
            {
                source = new List<TextObject>();
                source.Add(new TextObject(My.Resources.Resources.Text_InstanceParameter, (object)false, (string)null));
                source.Add(new TextObject(My.Resources.Resources.Text_TypeParameter, (object)true, (string)null));
                
                MyRegistry._bindingTypeSelection = (IEnumerable<TextObject>)source;
            }
            return MyRegistry._bindingTypeSelection;
        }

        private static IEnumerable<TextObject> _parameterGroupSelection;
        /// <summary>
        /// One entry per BuiltInParameterGroup value. The label comes from LabelUtils, and the
        /// boxed enum value is kept as the entry's value. The list is built once and never reset.
        /// </summary>
        public static IEnumerable<TextObject> GetParameterGroupSelection()
        {
            List<TextObject> source;
            if (MyRegistry._parameterGroupSelection == null)
            {
                source = new List<TextObject>();
                foreach (object t in (Array)Enum.GetValues(typeof(BuiltInParameterGroup)))
                {
                    // Conversions.ToInteger and the cast turn the boxed enum back into
                    // BuiltInParameterGroup only to look up its label; the object stored is the
                    // original boxed value.
                    source.Add(new TextObject(LabelUtils.GetLabelFor((BuiltInParameterGroup)Conversions.ToInteger(t)), RuntimeHelpers.GetObjectValue(
                                                                          t), (string)null));
                }
                MyRegistry._parameterGroupSelection = (IEnumerable<TextObject>)source;
            }
            return MyRegistry._parameterGroupSelection;
        }

        private static IEnumerable<TextObject> _parameterTypeSelection;
        private static IEnumerable<Wellalor.Tables.RevitAddin.Data.CategoryObject> _boundableCategoryList;
        /// <summary>
        /// One entry per MParameterType value, built once and never reset. The member whose integer
        /// value is 17 is represented by a FamilyTypeObject instead of a labelled TextObject.
        /// </summary>
        public static IEnumerable<TextObject> GetParameterTypeSelection()
        {
            List<TextObject> source;
            if (MyRegistry._parameterTypeSelection == null)
            {
                source = new List<TextObject>();
                foreach (object t in (Array)Enum.GetValues(typeof(MParameterType)))
                {
                    if (Conversions.ToInteger(t) == 17)
                    {
                        source.Add((TextObject)new FamilyTypeObject());
                    }
                    else
                    {
                        source.Add(new TextObject(LabelHelper.GetLabelFor((MParameterType)Conversions.ToInteger(t)), RuntimeHelpers.GetObjectValue(
                                                                              t), (string)null));
                    }
                }
                MyRegistry._parameterTypeSelection = (IEnumerable<TextObject>)source;
            }
            return MyRegistry._parameterTypeSelection;
        }

        /// <summary>
        /// Lists the categories of the active document that allow bound parameters. It needs
        /// _activeUIDocument, so it fails until Initialize has succeeded. Where and Select are
        /// deferred, so each enumeration walks the categories again and creates new CategoryObject
        /// instances.
        /// </summary>
        public static IEnumerable<Wellalor.Tables.RevitAddin.Data.CategoryObject> GetBoundableCategoryList(){
            if (MyRegistry._boundableCategoryList == null)
                MyRegistry._boundableCategoryList = MyRegistry._activeUIDocument.Document.Settings.Categories.Cast<Category>().Where<Category>(it => it.AllowsBoundParameters)
                                                         .Select<Category, Wellalor.Tables.RevitAddin.Data.CategoryObject>(it => new
                                                                                                                                        Wellalor.Tables.RevitAddin.Data.CategoryObject(it));
            return MyRegistry._boundableCategoryList;
        }

        /// <summary>
        /// Returns true only when UIApplication is valid and its active document is valid and is
        /// not a family document. When it returns false, the document state and caches are
        /// unchanged, except that CurrentRevitWindow has already been replaced.
        /// </summary>
        public static bool Initialize(){
            bool flag;
            if (MyRegistry.UIApplication != null && MyRegistry.UIApplication.IsValidObject)
            {
                // Runs before the document checks, so the window wrapper is refreshed even when
                // the call returns false.
                MyRegistry.CurrentRevitWindow = RevitWindow.Create(MyRegistry.UIApplication);
                UIDocument activeUidocument = MyRegistry.UIApplication.ActiveUIDocument;
                if (activeUidocument != null && activeUidocument.IsValidObject)
                {
                    flag = !activeUidocument.Document.IsFamilyDocument;
                    if (flag)
                    {
                        MyRegistry._activeUIDocument = activeUidocument;
                        MyRegistry.SelectedElmenetIds = MyRegistry._activeUIDocument.Selection.GetElementIds();
                        using (FilteredElementCollector elementCollector = new FilteredElementCollector(MyRegistry._activeUIDocument.Document))
                        {
                            // Keeps only parameter elements whose definition appears in the
                            // document's ParameterBindings, meaning parameters that are actually
                            // bound to categories.
                            IEnumerable<ParameterElement> boundParameterElements = elementCollector.OfClass(typeof(ParameterElement)).ToElements().Cast<ParameterElement>()
                                                                                           .Where<ParameterElement>(it => MyRegistry._activeUIDocument.Document.ParameterBindings.Contains(it.GetDefinition()));
                            // An exact type comparison rather than "is", so SharedParameterElement
                            // instances, which derive from ParameterElement, land only in the
                            // shared list below.
                            MyRegistry.ProjectParameterElements = boundParameterElements
                                                                                           .Where<ParameterElement>(it => it.GetType() == typeof(ParameterElement)).ToList<ParameterElement>();
                            MyRegistry.SharedParameterElements = boundParameterElements.Where<ParameterElement>(it => it.GetType() == typeof(SharedParameterElement)).Cast<SharedParameterElement>()
                                                                                                                .ToList<SharedParameterElement>();
                        }
                        // GetElements is an extension method; its result is sorted so phase
                        // filters appear by name.
                        MyRegistry.PhaseFilters = MyRegistry._activeUIDocument.Document.GetElements<PhaseFilter>().OrderBy<PhaseFilter, string>(it =>
                                                                                                                                               it.Name).ToList<PhaseFilter>();
                        // Clears the document-dependent caches so the next readers rebuild them
                        // for the newly active document.
                        MyRegistry.AvailableAttributePerCategory.Clear();
                        MyRegistry.AvailableTypeAttributePerCategory.Clear();
                        MyRegistry.ElementTypePreviewImages.Clear();
                        // Setting these lazy fields to null makes MapWarningToRating and
                        // GetBoundableCategoryList rebuild on their next access.
                        MyRegistry._mapWarningToRating = null;
                        MyRegistry._boundableCategoryList = null;
                        MyRegistry.LoadLoggerConfig();
                        flag = true;
                    }
                }else
                    flag = false;
            }
            else
                flag = false;
            return flag;
        }

        /// <summary>
        /// The list replaces XMLSerializationHelper.ExtraType as a whole, so a type left out here
        /// is no longer in it.
        /// </summary>
        public static void InitConfiguration(){
            List<Type> list = new List<Type>();
            list.Add(typeof(InternParameter));
            list.Add(typeof(SharedParameter));
            list.Add(typeof(ProjectParameter));
            list.Add(typeof(SpecialParameter));
            list.Add(typeof(RevitClassProperty));
            list.Add(typeof(ElementCollection));
            list.Add(typeof(CategoryCollection));
            list.Add(typeof(WorksetCollection));
            list.Add(typeof(ElementMaterialCollection));
            list.Add(typeof(RevitDocumentSource));
            list.Add(typeof(FailureCollection));
            list.Add(typeof(ElementFilterData));
            list.Add(typeof(GeometryCollection));
            list.Add(typeof(Wellalor.Tables.RevitAddin.Configuration.RevitSettings));
            list.Add(typeof(ElementImageOptions));
            list.Add(typeof(CategoryBindingAttribute));
            list.Add(typeof(ParameterBindingCollection));
            list.Add(typeof(SharedParameterInProject));
            list.Add(typeof(SharedParameterInFamily));
            list.Add(typeof(SharedParameterObject));
            list.Add(typeof(SharedParameterCollection));
            list.Add(typeof(CreationOption));
            list.Add(typeof(FamilyParameterCollection));
            list.Add(typeof(ElementComponentCatalog));
            list.Add(typeof(ElementComponentCollection));
            XMLSerializationHelper.ExtraType = list.ToArray();

            Wellalor.Tables.Utils.GlobalRegistry.AppVersion = My.MyProject.Application.Info.Version;
            Wellalor.Tables.Utils.GlobalRegistry.DefaultStartFilePath = Constants.Default_Workbook_Path;
            Wellalor.Tables.Utils.GlobalRegistry.DefaultAppDataPath = Constants.Default_AppData_Path;
            Wellalor.Tables.Utils.GlobalRegistry.DatasourceType = DatasourceType.RevitDocument;
            // Reads ControlledApplication, so that field must be set before this method is called.
            Wellalor.Tables.Utils.GlobalRegistry.DatasourceVersion = MyRegistry.ControlledApplication.VersionBuild;
            Wellalor.Tables.Utils.GlobalRegistry.RollerFileAppender = Constants.RollingFileAppender;
            // Also called by Initialize. A later call finds the rolling appender by name and
            // reconfigures it instead of adding a second one.
            MyRegistry.LoadLoggerConfig();
        }

        /// <summary>
        /// Settings are stored per Revit version: the path is app data folder, then VersionName,
        /// then the configuration file name.
        /// </summary>
        public static void LoadConfiguration(){
            // Load Global Settings
            string path = Path.Combine(Constants.Default_AppData_Path, MyRegistry.UIApplication.Application.VersionName, Constants.Default_Configure_Filename);
            if (File.Exists(path)){
                // A file that cannot be deserialized is logged and ignored, so the settings
                // already in memory stay in effect.
                try{
                    GlobalSettings globalSettings = XMLSerializationHelper.DeserializeFromFile<GlobalSettings>(path);
                    My.MySettingsProperty.Settings.RecentFileList = globalSettings.RecentFilelist;
                    My.MySettingsProperty.Settings.LastGUILayout = globalSettings.LastGUILayout;
                    My.MySettingsProperty.Settings.GlobalSettings = globalSettings;
                }catch (Exception ex){
                    // ProjectData calls keep the VB runtime's error state in step with the catch
                    // block; they do not change how the exception is handled.
                    ProjectData.SetProjectError(ex);
                    Exception exception = ex;
                    MyRegistry.logger.Error("Failed to load the configuration", exception);
                    ProjectData.ClearProjectError();
                }
            }
            // Ensures later code always finds a GlobalSettings object, whether or not a file was
            // read.
            if (My.MySettingsProperty.Settings.GlobalSettings == null)
                My.MySettingsProperty.Settings.GlobalSettings = new GlobalSettings();

            // Load Application Settings
            ApplicationSettings.LoadSettings();

            // Shares the loaded lists and settings with the rest of the application through
            // GlobalRegistry; this must come after the settings are loaded.
            Wellalor.Tables.Utils.GlobalRegistry.RecentFileList = My.MySettingsProperty.Settings.RecentFileList;
            Wellalor.Tables.Utils.GlobalRegistry.UserSettings = My.MySettingsProperty.Settings.GlobalSettings;
        }

        /// <summary>
        /// Mirror of LoadConfiguration: copies the recent file list and GUI layout into the
        /// GlobalSettings object, then writes it to the same per-version path.
        /// </summary>
        public static void SaveConfiguration(){
            string path = Path.Combine(Constants.Default_AppData_Path, MyRegistry.UIApplication.Application.VersionName, Constants.Default_Configure_Filename);
            // Creating the folder happens outside the try, so a failure here reaches the caller
            // instead of being logged.
            if (!Directory.Exists(Path.GetDirectoryName(path)))
                Directory.CreateDirectory(Path.GetDirectoryName(path));
            try{
                GlobalSettings globalSettings = My.MySettingsProperty.Settings.GlobalSettings;
                globalSettings.RecentFilelist = My.MySettingsProperty.Settings.RecentFileList;
                globalSettings.LastGUILayout = My.MySettingsProperty.Settings.LastGUILayout;
                XMLSerializationHelper.SerializeToFile<GlobalSettings>(globalSettings, path);
            }catch (Exception ex){
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                MyRegistry.logger.Error("Failed to save the configuration", exception);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Upgrades a table in place. Each column bound to a ClassProperty is rebound to a
        /// RevitClassProperty wrapping it, with the column as its host.
        /// </summary>
        public static void UpgradeTable(Table table){
            foreach (TableColumn column in table.Columns){
              if (column.BoundAttribute is ClassProperty)
              {
                  TableColumn tableColumn = column;
                  RevitClassProperty revitClassProperty = new RevitClassProperty((ClassProperty)column.BoundAttribute);
                  revitClassProperty.Host = (DefinedNameConnector)column;
                  ObjectAttribute objectAttribute = (ObjectAttribute)revitClassProperty;
                  tableColumn.BoundAttribute = objectAttribute;
              }
            }
            // When a datasource has attribute filters but no combined filter, all of those filters
            // are joined with AND. An existing Filter is left untouched.
            if (table.Datasource != null && table.Datasource.Filter == null && table.Datasource.AttributeFilters.Count > 0)
                table.Datasource.Filter = (SmartObjectFilter)new LogicalAndFilter((IEnumerable<SmartObjectFilter>)table.Datasource.AttributeFilters);
        }
        /// <summary>
        /// A null data does nothing.
        /// </summary>
        public static void LoadConfigurationFromCustomData(CustomData data){
            if (data != null){

              // The version string is parsed only when there are connected objects, because &&
              // stops early; new Version throws if that string is not a valid version. Data at or
              // below the fixed version triggers one warning, then each connected object is
              // upgraded.
              if (data.ConnectedObjects.Count > 0 && new Version(data.Version) <= new Version(2021, 2, 20)){ 
                Helper.ShowWarningDialog(Wellalor.Tables.RevitAddin.My.Resources.Resources.MyRegistry_R001, (System.Windows.Forms.IWin32Window) null);
                foreach (DefinedNameConnector connectedObject in data.ConnectedObjects){
                  // A single field with no source gets a RevitDocumentSource; tables go through
                  // UpgradeTable.
                  if (connectedObject is SingleField)
                  {
                    SingleField singleField = (SingleField)connectedObject;
                    if (singleField.Source == null)
                        singleField.Source = (SingleObjectSource)new RevitDocumentSource();
                  }else if (connectedObject is Table)
                      MyRegistry.UpgradeTable((Table)connectedObject);
                }
              }

              Wellalor.Tables.RevitAddin.Configuration.RevitSettings settings;
              // Element image options are taken from the data only when its Settings object is a
              // RevitSettings.
              if (data.Settings is Wellalor.Tables.RevitAddin.Configuration.RevitSettings revitSettings){
                  settings = revitSettings;
                if (settings != null)
                    My.MySettingsProperty.Settings.GlobalSettings.ElementImageOptions = settings.ElementImageOptions;
              }
            }
        }

        /// <summary>
        /// Any Settings object that is not a RevitSettings, including null, is replaced by a new
        /// RevitSettings before the image options are copied in.
        /// </summary>
        public static void SaveConfigurationToCustomData(CustomData data){
            if (data != null){
              if (!(data.Settings is Wellalor.Tables.RevitAddin.Configuration.RevitSettings revitSettings)){
                    revitSettings = new Wellalor.Tables.RevitAddin.Configuration.RevitSettings();
                    data.Settings = (Settings)revitSettings;
              }
              if (revitSettings != null)
                  revitSettings.ElementImageOptions = My.MySettingsProperty.Settings.GlobalSettings.ElementImageOptions;
            }
        }

        /// <summary>
        /// A log4net.config file next to the add-in assembly takes priority. Without it, the root
        /// level is set to Error and the appender list is searched.
        /// </summary>
        private static void LoadLoggerConfig(){
            FileInfo fileInfo = new FileInfo(Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "log4net.config"));
            if (fileInfo.Exists){
                log4net.Config.XmlConfigurator.Configure(fileInfo);
            }
             else {
            log4net.Repository.Hierarchy.Hierarchy repository = (log4net.Repository.Hierarchy.Hierarchy)LogManager.GetRepository();
            repository.Root.Level = log4net.Core.Level.Error;
            repository.Configured = true;
            log4net.Appender.IAppender[] appenders = repository.GetAppenders();
            int index = 0;
            while (index < appenders.Length){
                log4net.Appender.IAppender appender = appenders[index];
                // Operators.CompareString with false compares case-sensitively and returns 0 on a
                // match, so only an appender with exactly the configured name is reused.
                if (appender is log4net.Appender.RollingFileAppender && Operators.CompareString(appender.Name, Constants.RollingFileAppender, false) == 0){
                    MyRegistry.SetRollingFileAppender((log4net.Appender.RollingFileAppender)appender);
                    // Stops after reconfiguring the first match, so no new appender is added.
                    return;
                }
              checked { ++index; }
            }
            // Only reached when no matching appender exists; the new one is configured before it
            // is attached to the root logger.
            log4net.Appender.RollingFileAppender roller = new log4net.Appender.RollingFileAppender();
            MyRegistry.SetRollingFileAppender(roller);
            repository.Root.AddAppender((log4net.Appender.IAppender)roller);
             }
        }

        /// <summary>
        /// Applies the fixed file settings to the given appender. Because StaticLogFileName is
        /// false, the active file name is the base path plus the "-yyyy-MM-dd" date part and
        /// ".txt". Composite mode rolls both on a new date and when a file reaches 10MB, keeping at
        /// most 2 size backups.
        /// </summary>
        private static void SetRollingFileAppender(
          log4net.Appender.RollingFileAppender roller){
            log4net.Layout.PatternLayout patternLayout = new log4net.Layout.PatternLayout()
            {
              ConversionPattern = "%date [%thread] %-5level %logger - %message%newline"
            };
            ((log4net.Core.IOptionHandler)patternLayout).ActivateOptions();
            roller.AppendToFile = true;
            roller.Name = Constants.RollingFileAppender;
            roller.File = Constants.Log_File_Path;
            roller.DatePattern = "-yyyy-MM-dd'.txt'";
            roller.Layout = ((log4net.Layout.ILayout)patternLayout);
            roller.RollingStyle = log4net.Appender.RollingFileAppender.RollingMode.Composite;
            roller.MaximumFileSize = "10MB";
            roller.MaxSizeRollBackups = 2;
            roller.StaticLogFileName = false;
            // log4net applies the property values only on ActivateOptions, so this call must stay
            // after every setting above.
            roller.ActivateOptions();
        }
    }
}
