/*
 * Turns add-in enum values and Revit categories into display labels, and keeps per-parameter "null
 * text" in the shared MyRegistry.NullTextDict. Most label overloads map each known value to a
 * resource string and fall back to the value's enum name. The spec and category overloads ask
 * Revit's LabelUtils instead, returning the enum name if that call throws. GetNullTextFor and
 * SetNullText choose the dictionary key the same way, so text stored by SetNullText is what
 * GetNullTextFor later returns. The key is the parameter type for Material, Image and FamilyType
 * parameters, and the built-in parameter id for other InternParameter instances.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Data;
using Wellalor.Tables.RevitAddin.My.Resources;

namespace Wellalor.Tables.RevitAddin.Utils
{
    /// <summary>
    /// Holds only static members, so callers use it without creating an instance.
    /// </summary>
    public class LabelHelper
    {
        /// <summary>
        /// Each case picks a fixed resource property for one SpecialParameterType. Any value
        /// without a case, including a number cast to the enum that names no member, reaches the
        /// default branch and gets its ToString text, which for an unnamed number is just its
        /// digits.
        /// </summary>
        public static string GetLabelFor(SpecialParameterType specialParamType)
        {
            // Every branch, including the default one, overwrites this empty string before it is
            // returned.
            string text = string.Empty;
            switch (specialParamType)
            {
                case SpecialParameterType.Room_Target_ClosedPlace:
                    text = Resources.LabelHelper_R021;
                    break;
                case SpecialParameterType.Room_Target_Object_View:
                    text = Resources.LabelHelper_R022;
                    break;
                case SpecialParameterType.Room_Target_ClosedPlace_CountOfCurves:
                    text = Resources.LabelHelper_R023;
                    break;
                case SpecialParameterType.Room_Target_ClosedPlace_AreaType:
                    text = Resources.LabelHelper_R073;
                    break;
                case SpecialParameterType.View_Target_Object:
                    text = Resources.LabelHelper_R024;
                    break;
                case SpecialParameterType.View_Target_Object_Host_Level:
                    text = Resources.LabelHelper_R025;
                    break;
                case SpecialParameterType.View_Target_Object_Scope_Box:
                    text = Resources.LabelHelper_R026;
                    break;
                case SpecialParameterType.View_Target_Object_VG_Category:
                    text = Resources.LabelHelper_R027;
                    break;
                case SpecialParameterType.View_Target_Object_VG_Group:
                    text = Resources.LabelHelper_R028;
                    break;
                case SpecialParameterType.View_Target_Object_Filter_Category:
                    text = Resources.LabelHelper_R029;
                    break;
                case SpecialParameterType.View_Target_Object_Filter_Group:
                    text = Resources.LabelHelper_R030;
                    break;
                case SpecialParameterType.View_Target_Object_Filter_ElementParameter:
                    text = Resources.LabelHelper_R031;
                    break;
                case SpecialParameterType.View_Target_Object_Template:
                    text = Resources.LabelHelper_R032;
                    break;
                case SpecialParameterType.PlaceableText_Object_HostType:
                    text = Resources.LabelHelper_R061;
                    break;
                case SpecialParameterType.TagText_Object_Type_Name:
                    text = Resources.LabelHelper_R062;
                    break;
                case SpecialParameterType.TagText_Object_Host_CP_Operation:
                    text = Resources.LabelHelper_R070;
                    break;
                case SpecialParameterType.TagText_Object_Host_CP_Operation_Level:
                    text = Resources.LabelHelper_R074;
                    break;
                case SpecialParameterType.TagText_Object_Host_CP_Operation_Workset:
                    text = Resources.LabelHelper_R033;
                    break;
                case SpecialParameterType.Schedule_Source_CountOfColumns:
                    text = Resources.LabelHelper_R034;
                    break;
                case SpecialParameterType.Schedule_Source_ColumnWidth:
                    text = Resources.LabelHelper_R036;
                    break;
                case SpecialParameterType.Schedule_Source_ColumnHeading:
                    text = Resources.LabelHelper_R037;
                    break;
                case SpecialParameterType.Workset_Active:
                    text = Resources.LabelHelper_R038;
                    break;
                case SpecialParameterType.Schedule_Source_NumberOfSections:
                    text = Resources.LabelHelper_R040;
                    break;
                case SpecialParameterType.Schedule_Source_NumberOfSections_SubGroupNames:
                    text = Resources.LabelHelper_R041;
                    break;
                case SpecialParameterType.Schedule_Source_NumberOfSections_GroupNames:
                    text = Resources.LabelHelper_R069;
                    break;
                case SpecialParameterType.Schedule_Full_CountOfRows:
                    text = Resources.LabelHelper_R042;
                    break;
                case SpecialParameterType.Schedule_Full_CountOfCharacters:
                    text = Resources.LabelHelper_R072;
                    break;
                case SpecialParameterType.Schedule_Full_CountOfCells:
                    text = Resources.LabelHelper_R087;
                    break;
                case SpecialParameterType.Element_OwnerViewId:
                    text = Resources.LabelHelper_R055;
                    break;
                case SpecialParameterType.Element_OwnerViewId_Name:
                    text = Resources.LabelHelper_R054;
                    break;
                case SpecialParameterType.Element_Host_TopElevation:
                    text = Resources.LabelHelper_R088;
                    break;
                case SpecialParameterType.Element_Host_BottomElevation:
                    text = Resources.LabelHelper_R089;
                    break;
                case SpecialParameterType.Door_Swing_Direction:
                    text = Resources.LabelHelper_R056;
                    break;
                case SpecialParameterType.ViewFilterOrTemplate_CountOfUsedView:
                    text = Resources.LabelHelper_R065;
                    break;
                case SpecialParameterType.Material_Area:
                    text = Resources.LabelHelper_R067;
                    break;
                case SpecialParameterType.Material_Volume:
                    text = Resources.LabelHelper_R068;
                    break;
                case SpecialParameterType.Workset_CountOfElements:
                    text = Resources.LabelHelper_R039;
                    break;
                case SpecialParameterType.Document_Central_Path:
                    text = Resources.LabelHelper_R060;
                    break;
                case SpecialParameterType.Document_NorthArrowImage:
                    text = Resources.LabelHelper_R076;
                    break;
                case SpecialParameterType.View_PlacedOnSheet:
                    text = Resources.LabelHelper_R043;
                    break;
                case SpecialParameterType.T3D_Extra_Parameters:
                    text = Resources.LabelHelper_R080;
                    break;
                case SpecialParameterType.T3D_Settings:
                    text = Resources.LabelHelper_R081;
                    break;
                case SpecialParameterType.DimensionSetting:
                    text = Resources.LabelHelper_R090;
                    break;
                // Unlisted values still get a readable label, so adding an enum member without a
                // case here shows its raw name rather than failing.
                default:
                    text = specialParamType.ToString();
                    break;
            }
            return text;
        }

        /// <summary>
        /// FamilyType is formatted locally instead of being sent to Revit; for a Text_FamilyType
        /// value of "Type" the result is "&lt;Type...&gt;". Every other type is first converted by
        /// MPTypeUtils.ConvertFromMPT and then passed to LabelUtils.GetLabelForSpec.
        /// </summary>
        public static string GetLabelFor(MParameterType mpt)
        {
            string result;
            try
            {
                result = ((mpt != MParameterType.FamilyType) ? Autodesk.Revit.DB.LabelUtils.GetLabelForSpec(MPTypeUtils.ConvertFromMPT(mpt)) : string.Format("<{0}...>", Resources.Text_FamilyType));
            }
            catch (Exception ex)
            {
                // An exception from either the conversion or the Revit lookup gives the enum name
                // as the label. The Visual Basic runtime's project error is set and then cleared
                // straight away, so no Err state is left behind after this fallback.
                ProjectData.SetProjectError(ex);
                result = mpt.ToString();
                ProjectData.ClearProjectError();
            }

            return result;
        }

        /// <summary>
        /// The room and space options share resources: both PlaceToView values map to R078 and both
        /// TagFamily values to R079. They therefore show the same label, and changing one of those
        /// resources changes both options.
        /// </summary>
        public static string GetLabelFor(CreationOptionType cot)
        {
            return cot switch
            {
                CreationOptionType.ViewDuplicateOption => Resources.LabelHelper_R001,
                CreationOptionType.ViewDuplicateFrom => Resources.LabelHelper_R077,
                CreationOptionType.RoomPlaceToView => Resources.LabelHelper_R078,
                CreationOptionType.RoomTagFamily => Resources.LabelHelper_R079,
                CreationOptionType.SpacePlaceToView => Resources.LabelHelper_R078,
                CreationOptionType.SpaceTagFamily => Resources.LabelHelper_R079,
                _ => cot.ToString(),
            };
        }

        /// <summary>
        /// Maps each named RoomState to its own resource; any other value falls back to its enum
        /// name.
        /// </summary>
        public static string GetLabelFor(RoomState rs)
        {
            return rs switch
            {
                RoomState.Unknown => Resources.LabelHelper_R082,
                RoomState.Placed => Resources.LabelHelper_R083,
                RoomState.NotPlaced => Resources.LabelHelper_R084,
                RoomState.NotEnclosed => Resources.LabelHelper_R085,
                RoomState.Redundant => Resources.LabelHelper_R086,
                _ => rs.ToString(),
            };
        }

        /// <summary>
        /// The label comes from Revit for the given built-in category.
        /// </summary>
        public static string GetLabelFor(Autodesk.Revit.DB.BuiltInCategory category)
        {
            try
            {
                return Autodesk.Revit.DB.LabelUtils.GetLabelFor(category);
            }
            catch (Exception ex)
            {
                // The exception is recorded and then cleared in the Visual Basic runtime, so
                // execution falls through to the enum-name fallback below.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            // Reached only when the Revit lookup threw, because the try block returns directly on
            // success.
            return category.ToString();
        }

        /// <summary>
        /// Category types are not localized; the label is always the enum member name.
        /// </summary>
        public static string GetLabelFor(Autodesk.Revit.DB.CategoryType ct)
        {
            return ct.ToString();
        }

        /// <summary>
        /// Returns null when the attribute is not an ElementParameter, when no entry exists for its
        /// key, and when it is neither one of the three typed cases nor an InternParameter.
        /// </summary>
        public static string? GetNullTextFor(ObjectAttribute attribte)
        {
            if (attribte is ElementParameter)
            {
                var elementParameter = (ElementParameter)attribte;
                // For Material, Image and FamilyType the key is the parameter type itself. Every
                // parameter of one of these types therefore shares a single null text, whichever
                // parameter it is.
                if (elementParameter.ParameterType == MParameterType.Material || elementParameter.ParameterType == MParameterType.Image || elementParameter.ParameterType == MParameterType.FamilyType)
                {
                    if (MyRegistry.NullTextDict.ContainsKey((long)elementParameter.ParameterType))
                    {
                        return MyRegistry.NullTextDict[(long)elementParameter.ParameterType];
                    }
                }
                else if (elementParameter is InternParameter)
                {
                    // Other element parameters are looked up by their built-in parameter id, so
                    // each built-in parameter can have its own text. Element parameters that are
                    // not InternParameter never match here.
                    var internParameter = (InternParameter)elementParameter;
                    if (MyRegistry.NullTextDict.ContainsKey((long)internParameter.BuiltinParameter))
                    {
                        return MyRegistry.NullTextDict[(long)internParameter.BuiltinParameter];
                    }
                }
            }

            // For the nullable string return type, default is null, which tells the caller that no
            // null text is registered.
            return default;
        }

        /// <summary>
        /// Uses the same key choice as GetNullTextFor so that the two methods read and write the
        /// same entries. Attributes that match neither branch are ignored and nothing is stored.
        /// </summary>
        public static void SetNullText(ObjectAttribute attribute, string text)
        {
            if (attribute is ElementParameter)
            {
                var elementParameter = (ElementParameter)attribute;
                if (elementParameter.ParameterType == MParameterType.Material || elementParameter.ParameterType == MParameterType.Image || elementParameter.ParameterType == MParameterType.FamilyType)
                {
                    // An existing entry is left as it is, so when this is called twice for the
                    // same key, the first text stays and the later one is dropped.
                    if (!MyRegistry.NullTextDict.ContainsKey((long)elementParameter.ParameterType))
                    {
                        MyRegistry.NullTextDict.Add((long)elementParameter.ParameterType, text);
                    }
                }
                else if (elementParameter is InternParameter)
                {
                    var internParameter = (InternParameter)elementParameter;
                    // The same first-text-wins rule holds for built-in parameter keys. A parameter
                    // whose text was already registered keeps its earlier value.
                    if (!MyRegistry.NullTextDict.ContainsKey((long)internParameter.BuiltinParameter))
                    {
                        MyRegistry.NullTextDict.Add((long)internParameter.BuiltinParameter, text);
                    }
                }
            }
        }
    }
}
