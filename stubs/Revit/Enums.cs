// Stand-in for the Revit API's enumerations (Autodesk.Revit.*): only the members the add-in and RevitUtilities use; numbers the code casts keep their values.
namespace Autodesk.Revit.DB
{
    public enum BuiltInParameter
    {
        INVALID = -1,
        // numbers cast by the code (CType(n, BuiltInParameter)); names deduced from the use around them
        PARAM_1001103 = -1001103, PARAM_1001107 = -1001107, PARAM_1002001 = -1002001,
        ALL_MODEL_TYPE_NAME = -1002002, ELEM_TYPE_PARAM = -1002050, ELEM_PARTITION_PARAM = -1002053, ID_PARAM = -1002100,
        VIEW_NAME = -1005112, PARAM_1005113 = -1005113, PARAM_1005163 = -1005163, PLAN_VIEW_LEVEL = -1005166,
        PARAM_1005176 = -1005176, VIEW_TEMPLATE = -1005199, VIEW_SHEET_NUMBER = -1005206,
        ROOM_NUMBER = -1006900, ROOM_NAME = -1006901, LEVEL_ELEV = -1007102, LEVEL_IS_BUILDING_STORY = -1007111,
        SHEET_NUMBER = -1007400, SHEET_NAME = -1007401, LEVEL_NAME = -1008000, PARAM_1008210 = -1008210,
        PARAM_1010105 = -1010105, PARAM_1011002 = -1011002, PARAM_1011003 = -1011003,
        PHASE_CREATED = -1012100, PHASE_DEMOLISHED = -1012101, VIEW_PHASE = -1012102, PARAM_1012109 = -1012109,
        ROOM_PHASE = -1012113, VIEW_PHASE_FILTER = -1012201, PARAM_1012202 = -1012202, PARAM_1012806 = -1012806,
        PARAM_1140362 = -1140362, PARAM_1140400 = -1140400,
        // used by name only
        ALL_MODEL_FAMILY_CATEGORY = -1190001, ALL_MODEL_FAMILY_NAME, ALL_MODEL_MANUFACTURER, ALL_MODEL_MARK, ALL_MODEL_MODEL,
        ALL_MODEL_TYPE_COMMENTS, ELEM_CATEGORY_PARAM_MT, ELEM_FAMILY_AND_TYPE_PARAM, ELEM_FAMILY_PARAM, FAMILY_NAME_PROPERTY,
        PROJECT_REVISION_REVISION_DATE, PROJECT_REVISION_REVISION_DESCRIPTION, PROJECT_REVISION_REVISION_ISSUED,
        PROJECT_REVISION_REVISION_ISSUED_BY, PROJECT_REVISION_REVISION_ISSUED_TO, PROJECT_REVISION_REVISION_NUM,
        PROJECT_REVISION_SEQUENCE_NUM, ROOM_BASE_LEVEL_PARAM, ROOM_ID_IN_PHASE, ROOM_UPPER_LEVEL, STAIRS_BASE_LEVEL_PARAM,
        STAIRS_TOP_LEVEL_PARAM, STRUCTURAL_THICKNESS, SYMBOL_ID_PARAM, VIEW_FAMILY, VIEW_FAMILY_TYPE_NAME,
        WALL_STRUCTURAL_SIGNIFICANT, WALL_STRUCTURAL_USAGE_PARAM, WALL_ATTR_WIDTH_PARAM, WALL_USER_HEIGHT_PARAM,
        ROOM_AREA, HOST_AREA_COMPUTED, HOST_VOLUME_COMPUTED, ELEM_LEVEL_PARAM, DATUM_TEXT,
    }

    /// <summary>
    /// The stub lists only some of Revit's categories. Enum.Parse of a name that Revit has but this
    /// list lacks, such as OST_Stairs, throws ArgumentException here, where Revit would return the
    /// category.
    /// </summary>
    public enum BuiltInCategory
    {
        INVALID = -1,
        OST_Walls = -2000011, OST_Floors = -2000032, OST_Roofs = -2000035, OST_Ceilings = -2000038,
        OST_Views = -2000279, OST_TitleBlocks = -2000280, OST_PhaseFilters = -2006000,
        OST_Columns = -2001330, OST_Dimensions = -2000260, OST_Doors = -2000023, OST_Windows = -2000014,
        OST_Families = -2002000, OST_GenericModel = -2000151, OST_IOSDetailGroups = -2000096, OST_IOSModelGroups = -2000095,
        OST_Levels = -2000240, OST_Grids = -2000220, OST_MEPSpaces = -2003600, OST_Materials = -2000700,
        OST_ProjectInformation = -2003101, OST_Rooms = -2000160, OST_Sheets = -2003100, OST_StructuralColumns = -2001330 + 1,
        OST_StructuralFoundation = -2001300, OST_StructuralFraming = -2001320, OST_StructuralFramingSystem = -2001327,
        OST_StructuralStiffener = -2001354, OST_StructuralTruss = -2001336, OST_TextNotes = -2000300,
        OST_Viewers = -2000055, OST_Schedules = -2000573, OST_Viewports = -2000510, OST_Phases = -2006001,
        OST_Furniture = -2000080, OST_RasterImages = -2000560, OST_LinePatterns = -2000180, OST_FillPatterns = -2000176,
    }

    public enum StorageType { None, Integer, Double, String, ElementId }

    public enum ParameterType
    {
        Invalid = 0, Text = 1, Integer = 2, Number = 3, Length = 4, Area = 5, Volume = 6, Angle = 7, URL = 8, Material = 9,
        YesNo = 10, Force = 11, AreaForce = 13, Moment = 14, FixtureUnit = 15, MultilineText = 16, FamilyType = 17,
        LoadClassification = 18, NumberOfPoles = 19, Image = 20, ParameterType105 = 105,
    }

    public enum UnitType { UT_Undefined = -2, UT_Custom = -1, UT_Length = 0, UT_Area = 1, UT_Volume = 2, UT_Angle = 3, UT_Number = 4 }

    public enum DisplayUnitType
    {
        DUT_UNDEFINED = -2, DUT_CUSTOM = -1, DUT_METERS = 0, DUT_CENTIMETERS, DUT_MILLIMETERS, DUT_DECIMAL_FEET, DUT_DECIMAL_INCHES,
        DUT_SQUARE_METERS, DUT_SQUARE_FEET, DUT_CUBIC_METERS, DUT_CUBIC_FEET, DUT_DECIMAL_DEGREES, DUT_GENERAL, DUT_FIXED,
    }

    public enum ViewFamily { Invalid, FloorPlan, CeilingPlan, StructuralPlan, AreaPlan, Section, Elevation, ThreeDimensional, Schedule, Sheet, Legend, Drafting }
    public enum ViewType { Undefined, FloorPlan, CeilingPlan, EngineeringPlan, AreaPlan, Section, Elevation, ThreeD, Schedule, DrawingSheet, Legend, DraftingView, ProjectBrowser, SystemBrowser, Internal }
    public enum WorksetKind { OtherWorkset, UserWorkset, FamilyWorkset, StandardWorkset, ViewWorkset }
    public enum CategoryType { Invalid, Model, Annotation, Internal, AnalyticalModel }
    public enum ElementOnPhaseStatus { None, Past, Existing, Demolished, New, Temporary, Future }
    public enum CheckoutStatus { OwnedByOtherUser, OwnedByCurrentUser, NotOwned }
    public enum TransactionStatus { Uninitialized, Started, RolledBack, Committed, Pending, Error, Proceed }
    public enum SetComparisonResult { Disjoint = 0, Overlap = 1, Subset = 2, Superset = 3, Equal = 4, LeftEmpty = 5, RightEmpty = 6, BothEmpty = 7 }
    public enum SectionType { None = -1, Header = 0, Body = 1, Summary = 2, Footer = 3 }
    public enum ScheduleFieldType { Instance, ElementType, Count, ViewBased, Formula, Percentage, Room, FromRoom, ToRoom, ProjectInfo, Material, MaterialQuantity, RevitLinkInstance, RevitLinkType, StructuralMaterial, Space, Analytical }
    public enum ScheduleFilterType { Equal, NotEqual, GreaterThan, GreaterThanOrEqual, LessThan, LessThanOrEqual, Contains, NotContains, BeginsWith, NotBeginsWith, EndsWith, NotEndsWith, HasParameter, HasValue, HasNoValue }
    public enum ScheduleSortOrder { Ascending, Descending }
    public enum ScheduleHorizontalAlignment { Left, Center, Right }
    public enum BrowserOrganizationType { Views, Sheets, Schedules }
    public enum SortingOrder { None = 0, Ascending = 1, Descending = 2 }
}

namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public enum AccessLevel { Public = 1, Vendor = 2, Application = 3 }
}

namespace Autodesk.Revit.ApplicationServices
{
    public enum LanguageType
    {
        Unknown = -1, English_USA = 0, German, Spanish, French, Italian, Dutch, Chinese_Simplified, Chinese_Traditional,
        Japanese, Korean, Russian, Czech, Polish, Hungarian, Brazilian_Portuguese, English_GB,
    }
}

namespace Autodesk.Revit.UI
{
    public enum Result { Failed = -1, Succeeded = 0, Cancelled = 1 }
    public enum ItemSelectionDialogResult { Canceled, Confirmed }
}

namespace Autodesk.Revit.Attributes
{
    public enum TransactionMode { Automatic, Manual, ReadOnly }
    public enum RegenerationOption { Automatic, Manual }
    public enum JournalingMode { UsingCommandData, NoCommandData }
}
