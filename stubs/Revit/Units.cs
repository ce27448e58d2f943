// Stand-in for the Revit API's units (Autodesk.Revit.DB): the older DisplayUnitType/UnitType API and the newer ForgeTypeId one, document units, conversion and value formatting.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public class ForgeTypeId
    {
        public ForgeTypeId() : this("") { }
        public ForgeTypeId(string id) { TypeId = id; }
        public string TypeId { get; }
        public bool Empty() => string.IsNullOrEmpty(TypeId);
        public override bool Equals(object o) => o is ForgeTypeId f && f.TypeId == TypeId;
        public override int GetHashCode() => TypeId.GetHashCode();
        public static bool operator ==(ForgeTypeId a, ForgeTypeId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(ForgeTypeId a, ForgeTypeId b) => !(a == b);
        public override string ToString() => TypeId;
    }

    /// <summary>Newer unit ids; each stands for one DisplayUnitType.</summary>
    public static class UnitTypeId
    {
        public static ForgeTypeId Fixed => Of(DisplayUnitType.DUT_FIXED);
        public static ForgeTypeId General => Of(DisplayUnitType.DUT_GENERAL);
        public static ForgeTypeId Meters => Of(DisplayUnitType.DUT_METERS);
        public static ForgeTypeId Centimeters => Of(DisplayUnitType.DUT_CENTIMETERS);
        public static ForgeTypeId Millimeters => Of(DisplayUnitType.DUT_MILLIMETERS);
        public static ForgeTypeId Feet => Of(DisplayUnitType.DUT_DECIMAL_FEET);
        public static ForgeTypeId Inches => Of(DisplayUnitType.DUT_DECIMAL_INCHES);
        public static ForgeTypeId SquareMeters => Of(DisplayUnitType.DUT_SQUARE_METERS);
        public static ForgeTypeId SquareFeet => Of(DisplayUnitType.DUT_SQUARE_FEET);
        public static ForgeTypeId CubicMeters => Of(DisplayUnitType.DUT_CUBIC_METERS);
        public static ForgeTypeId CubicFeet => Of(DisplayUnitType.DUT_CUBIC_FEET);
        public static ForgeTypeId Degrees => Of(DisplayUnitType.DUT_DECIMAL_DEGREES);
        /// <summary>
        /// Ids here are "unit:" plus the DisplayUnitType name, unlike Revit, whose unit ids are
        /// schema strings of its own, so a Revit id string passed to ToDut fails the prefix test
        /// and throws.
        /// </summary>
        internal static ForgeTypeId Of(DisplayUnitType d) => new ForgeTypeId("unit:" + d);
        internal static DisplayUnitType ToDut(ForgeTypeId f)
        {
            if (f is null) throw new Autodesk.Revit.Exceptions.ArgumentNullException("unitTypeId");
            if (f.TypeId.StartsWith("unit:") && Enum.TryParse(f.TypeId.Substring(5), out DisplayUnitType d)) return d;
            throw new Autodesk.Revit.Exceptions.ArgumentException("Not a unit: " + f.TypeId);
        }
    }

    public static class SpecTypeId
    {
        public static ForgeTypeId Length => new ForgeTypeId("spec:Length");
        public static ForgeTypeId Area => new ForgeTypeId("spec:Area");
        public static ForgeTypeId Volume => new ForgeTypeId("spec:Volume");
        public static ForgeTypeId Angle => new ForgeTypeId("spec:Angle");
        public static ForgeTypeId Number => new ForgeTypeId("spec:Number");
        public static ForgeTypeId Int => new ForgeTypeId("spec:Integer");
        public static ForgeTypeId String => new ForgeTypeId("spec:Text");
        public static class Boolean { public static ForgeTypeId YesNo => new ForgeTypeId("spec:YesNo"); }
        internal static ForgeTypeId Of(ParameterType p) => new ForgeTypeId("spec:" + p);
    }

    public static class UnitUtils
    {
        /// <summary>Size of one display unit in internal units (feet, square feet, cubic feet, radians).</summary>
        static double Factor(DisplayUnitType d)
        {
            switch (d)
            {
                case DisplayUnitType.DUT_METERS: return 1 / 0.3048;
                case DisplayUnitType.DUT_CENTIMETERS: return 1 / 30.48;
                case DisplayUnitType.DUT_MILLIMETERS: return 1 / 304.8;
                case DisplayUnitType.DUT_DECIMAL_INCHES: return 1 / 12.0;
                case DisplayUnitType.DUT_SQUARE_METERS: return 1 / (0.3048 * 0.3048);
                case DisplayUnitType.DUT_CUBIC_METERS: return 1 / (0.3048 * 0.3048 * 0.3048);
                case DisplayUnitType.DUT_DECIMAL_DEGREES: return Math.PI / 180;
                case DisplayUnitType.DUT_UNDEFINED: case DisplayUnitType.DUT_CUSTOM: throw new Autodesk.Revit.Exceptions.ArgumentException("The unit can't be converted.");
                // Every unit not listed converts with factor 1. That fits the feet-based and
                // unitless units, but Revit scales every other unit by its own size.
                default: return 1;
            }
        }
        public static double ConvertFromInternalUnits(double v, DisplayUnitType d) => v / Factor(d);
        public static double ConvertToInternalUnits(double v, DisplayUnitType d) => v * Factor(d);
        public static double ConvertFromInternalUnits(double v, ForgeTypeId u) => ConvertFromInternalUnits(v, UnitTypeId.ToDut(u));
        public static double ConvertToInternalUnits(double v, ForgeTypeId u) => ConvertToInternalUnits(v, UnitTypeId.ToDut(u));
        public static double Convert(double v, DisplayUnitType from, DisplayUnitType to) => ConvertFromInternalUnits(ConvertToInternalUnits(v, from), to);
        public static IList<DisplayUnitType> GetValidDisplayUnits(UnitType u) => Units.Valid.TryGetValue(u, out var l) ? l.ToList() : new List<DisplayUnitType>();
        public static bool IsValidDisplayUnit(UnitType u, DisplayUnitType d) => GetValidDisplayUnits(u).Contains(d);
        public static string GetTypeCatalogString(DisplayUnitType d) => d.ToString().Replace("DUT_", "");
        public static string GetTypeCatalogStringForUnit(ForgeTypeId u) => GetTypeCatalogString(UnitTypeId.ToDut(u));
        public static ForgeTypeId GetUnitTypeId(DisplayUnitType d) => UnitTypeId.Of(d);
        public static bool IsUnitType(UnitType u) => u >= 0;
    }

    public class FormatOptions
    {
        public FormatOptions() { UseDefault = true; }
        public FormatOptions(DisplayUnitType d) { DisplayUnits = d; }
        public FormatOptions(DisplayUnitType d, double accuracy) { DisplayUnits = d; Accuracy = accuracy; }
        public FormatOptions(ForgeTypeId u) : this(UnitTypeId.ToDut(u)) { }
        public FormatOptions(ForgeTypeId u, double accuracy) : this(UnitTypeId.ToDut(u), accuracy) { }
        public bool UseDefault { get; set; }
        public DisplayUnitType DisplayUnits { get; set; } = DisplayUnitType.DUT_GENERAL;
        public double Accuracy { get; set; } = 0.01;
        public bool SuppressTrailingZeros { get; set; }
        public bool UseDigitGrouping { get; set; }
        public ForgeTypeId GetUnitTypeId() => UnitTypeId.Of(DisplayUnits);
        public void SetUnitTypeId(ForgeTypeId u) => DisplayUnits = UnitTypeId.ToDut(u);
    }

    public class Units
    {
        internal static readonly Dictionary<UnitType, DisplayUnitType[]> Valid = new Dictionary<UnitType, DisplayUnitType[]>
        {
            [UnitType.UT_Length] = new[] { DisplayUnitType.DUT_METERS, DisplayUnitType.DUT_CENTIMETERS, DisplayUnitType.DUT_MILLIMETERS, DisplayUnitType.DUT_DECIMAL_FEET, DisplayUnitType.DUT_DECIMAL_INCHES },
            [UnitType.UT_Area] = new[] { DisplayUnitType.DUT_SQUARE_METERS, DisplayUnitType.DUT_SQUARE_FEET },
            [UnitType.UT_Volume] = new[] { DisplayUnitType.DUT_CUBIC_METERS, DisplayUnitType.DUT_CUBIC_FEET },
            [UnitType.UT_Angle] = new[] { DisplayUnitType.DUT_DECIMAL_DEGREES },
            [UnitType.UT_Number] = new[] { DisplayUnitType.DUT_GENERAL, DisplayUnitType.DUT_FIXED },
        };
        readonly Dictionary<UnitType, FormatOptions> fo = new Dictionary<UnitType, FormatOptions>
        {
            [UnitType.UT_Length] = new FormatOptions(DisplayUnitType.DUT_METERS, 0.01),
            [UnitType.UT_Area] = new FormatOptions(DisplayUnitType.DUT_SQUARE_METERS, 0.01),
            [UnitType.UT_Volume] = new FormatOptions(DisplayUnitType.DUT_CUBIC_METERS, 0.01),
            [UnitType.UT_Angle] = new FormatOptions(DisplayUnitType.DUT_DECIMAL_DEGREES, 0.01),
            [UnitType.UT_Number] = new FormatOptions(DisplayUnitType.DUT_GENERAL, 0.01),
        };
        public Units() { }
        /// <summary>
        /// The unit system is ignored, so both constructors give the metric defaults in fo, whereas
        /// Revit starts an imperial document in feet.
        /// </summary>
        public Units(UnitSystem s) { }
        /// <summary>
        /// A unit type without an entry falls back to the UT_Number options here, whereas Revit
        /// throws an ArgumentException for a unit type that is not modifiable.
        /// </summary>
        public FormatOptions GetFormatOptions(UnitType u) => fo.TryGetValue(u, out var f) ? f : fo[UnitType.UT_Number];
        public FormatOptions GetFormatOptions(ForgeTypeId spec) => GetFormatOptions(FromSpec(spec));
        public void SetFormatOptions(UnitType u, FormatOptions f)
        {
            if (!UnitUtils.IsValidDisplayUnit(u, f.DisplayUnits)) throw new Autodesk.Revit.Exceptions.ArgumentException("The display unit does not fit the unit type.");
            fo[u] = f;
        }
        public void SetFormatOptions(ForgeTypeId spec, FormatOptions f) => SetFormatOptions(FromSpec(spec), f);
        public static bool IsModifiableUnitType(UnitType u) => Valid.ContainsKey(u);
        public static IList<UnitType> GetModifiableUnitTypes() => Valid.Keys.ToList();
        static UnitType FromSpec(ForgeTypeId s) => Enum.TryParse(s?.TypeId.Replace("spec:", ""), out ParameterType p) ? UnitTypeOf(p) : UnitType.UT_Number;

        internal static UnitType UnitTypeOf(ParameterType p) =>
            p == ParameterType.Length ? UnitType.UT_Length : p == ParameterType.Area ? UnitType.UT_Area : p == ParameterType.Volume ? UnitType.UT_Volume
            : p == ParameterType.Angle ? UnitType.UT_Angle : p == ParameterType.Number ? UnitType.UT_Number : UnitType.UT_Undefined;
        internal static StorageType StorageOf(ParameterType p) =>
            p == ParameterType.Integer || p == ParameterType.YesNo ? StorageType.Integer
            : p == ParameterType.Material || p == ParameterType.FamilyType || p == ParameterType.Image ? StorageType.ElementId
            : UnitTypeOf(p) != UnitType.UT_Undefined || p == ParameterType.ParameterType105 ? StorageType.Double : StorageType.String;

        internal XElement ToXml() => new XElement("units", fo.Select(f => new XAttribute(f.Key.ToString(), f.Value.DisplayUnits + " " + f.Value.Accuracy.ToString(CultureInfo.InvariantCulture))));
        internal static Units FromXml(XElement x)
        {
            var u = new Units();
            if (x != null)
                foreach (var a in x.Attributes())
                {
                    var p = a.Value.Split(' ');
                    u.fo[(UnitType)Enum.Parse(typeof(UnitType), a.Name.LocalName)] = new FormatOptions((DisplayUnitType)Enum.Parse(typeof(DisplayUnitType), p[0]), double.Parse(p[1], CultureInfo.InvariantCulture));
                }
            return u;
        }
    }
    public enum UnitSystem { Metric, Imperial }

    public static class UnitFormatUtils
    {
        static readonly Dictionary<DisplayUnitType, string> Symbol = new Dictionary<DisplayUnitType, string>
        {
            [DisplayUnitType.DUT_METERS] = " m", [DisplayUnitType.DUT_CENTIMETERS] = " cm", [DisplayUnitType.DUT_MILLIMETERS] = " mm",
            [DisplayUnitType.DUT_DECIMAL_FEET] = "'", [DisplayUnitType.DUT_DECIMAL_INCHES] = "\"", [DisplayUnitType.DUT_SQUARE_METERS] = " m²",
            [DisplayUnitType.DUT_SQUARE_FEET] = " SF", [DisplayUnitType.DUT_CUBIC_METERS] = " m³", [DisplayUnitType.DUT_CUBIC_FEET] = " CF",
            [DisplayUnitType.DUT_DECIMAL_DEGREES] = "°",
        };
        /// <summary>The value in the display unit, rounded to the accuracy, with the unit's symbol.</summary>
        internal static string Format(double v, FormatOptions fo)
        {
            var d = UnitUtils.ConvertFromInternalUnits(v, fo.DisplayUnits);
            var digits = fo.Accuracy >= 1 ? 0 : (int)Math.Round(-Math.Log10(fo.Accuracy));
            var r = Math.Round(d / fo.Accuracy) * fo.Accuracy;
            return r.ToString("F" + digits, CultureInfo.CurrentCulture) + (Symbol.TryGetValue(fo.DisplayUnits, out var s) ? s : "");
        }
        internal static bool TryParse(string s, FormatOptions fo, out double v)
        {
            v = 0; if (s == null) return false;
            var t = s.Trim();
            if (Symbol.TryGetValue(fo.DisplayUnits, out var sym) && t.EndsWith(sym.Trim())) t = t.Substring(0, t.Length - sym.Trim().Length).Trim();
            if (!double.TryParse(t, NumberStyles.Float, CultureInfo.CurrentCulture, out var d)) return false;
            v = UnitUtils.ConvertToInternalUnits(d, fo.DisplayUnits); return true;
        }
        /// <summary>
        /// maxAccuracy and forEditing are ignored here, so the text always uses the stored accuracy
        /// and the unit symbol; in Revit these flags change the result.
        /// </summary>
        public static string Format(Units u, UnitType t, double v, bool maxAccuracy, bool forEditing) => Format(v, u.GetFormatOptions(t));
        /// <summary>
        /// forEditing is ignored here too.
        /// </summary>
        public static string Format(Units u, ForgeTypeId spec, double v, bool forEditing) => Format(v, u.GetFormatOptions(spec));
        public static bool TryParse(Units u, UnitType t, string s, out double v) => TryParse(s, u.GetFormatOptions(t), out v);
        public static bool TryParse(Units u, ForgeTypeId spec, string s, out double v) => TryParse(s, u.GetFormatOptions(spec), out v);
    }
}
