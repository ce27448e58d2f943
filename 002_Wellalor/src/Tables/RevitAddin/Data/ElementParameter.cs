/*
 * Wraps one Revit element parameter as a table attribute, so that values can be read from and
 * written to elements. Subclasses supply only GetParameter(element). This class converts between
 * Revit storage types and .NET values: booleans, integers, colours, unit-converted doubles,
 * strings and referenced-element names. CreateParameter picks the shared, project or built-in
 * subclass from a live Parameter. GetSelectionList builds the candidate list for reference-style
 * parameters, and SetParameterValue reuses it through GetElementFromValue to turn typed text back
 * into an ElementId. The Joinable/JoinedWithTypeParameter pair lets reads fall back to the
 * element's type and blocks writes while that fallback is on.
 */
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.Exceptions;
using Wellalor.Tables.Utils;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.Utils;
using RevitHelper = Wellalor.Tables.RevitAddin.Utils.RevitHelper;

namespace Wellalor.Tables.RevitAddin.Data
{
    /// <summary>
    /// Every read, write and existence check goes through the single abstract GetParameter lookup,
    /// so a subclass changes behaviour only by how it finds the Parameter on an element.
    /// </summary>
    public abstract class ElementParameter : ObjectAttribute
    {
        /// <summary>
        /// This is the tolerance we use for double value to string value conversion
        /// because of internal floating precision
        /// </summary>
        public const double Double_Tolerance = 0.0000001;

        /// <summary>
        /// Set to Text by the constructor. It decides the .NET type reported by GetAttributeType,
        /// and through that whether unit conversion and unit lists apply.
        /// </summary>
        private MParameterType _ParameterType;
        /// <summary>
        /// Holds the definition's data-type spec id, not a display unit. When it is null,
        /// ConvertFromIntern and ConvertToIntern pass values through unchanged and
        /// GetAvailableUnits returns null.
        /// </summary>
        private ForgeTypeId _UnitType;
        private bool _JoinedWithTypeParameter;
        /// <summary>
        /// Tri-state. Null means CheckJoinable has not run yet, so the result is computed once and
        /// then cached.
        /// </summary>
        private bool? _joinable;

        /// <summary>
        /// Must return null when the element does not carry the parameter. InternExistOn,
        /// GetParameterValue and SetParameterValue all treat null as "absent" rather than as an
        /// error.
        /// </summary>
        public abstract Parameter GetParameter(Element element);

        /// <summary>
        /// Starts as an unjoined text attribute with no unit and an undecided joinability.
        /// </summary>
        protected ElementParameter()
        {
            ParameterType = MParameterType.Text;
            UnitType = null;
            JoinedWithTypeParameter = false;
            _joinable = null;
        }

        public MParameterType ParameterType
        {
            get { return _ParameterType; }
            set { _ParameterType = value; }
        }

        [XmlIgnore]
        public ForgeTypeId UnitType
        {
            get { return _UnitType; }
            set { _UnitType = value; }
        }

        [XmlAttribute]
        public bool JoinedWithTypeParameter
        {
            get { return _JoinedWithTypeParameter; }
            set { _JoinedWithTypeParameter = value; }
        }

        [XmlIgnore]
        public bool? Joinable
        {
            get { return _joinable; }
            set
            {
                _joinable = value;
                if (_joinable == false) JoinedWithTypeParameter = false;
            }
        }

        /// <summary>
        /// Picks the subclass in this order: shared parameters by GUID, then non-shared parameters
        /// whose built-in id is INVALID (user project parameters), and otherwise built-in
        /// parameters. The cast to InternalDefinition throws InvalidCastException if a non-shared
        /// definition is some other Definition type.
        /// </summary>
        public static ElementParameter CreateParameter(Parameter parameter, AttributeSource source = AttributeSource.Instance)
        {
            ElementParameter param;

            if (parameter.IsShared)
            {
                param = SharedParameter.Create(parameter.GUID, parameter.Definition, source);
            }
            else
            {
                InternalDefinition paramdef = (InternalDefinition)parameter.Definition;
                if (paramdef.BuiltInParameter == BuiltInParameter.INVALID)
                {
                    param = ProjectParameter.Create(parameter.Definition, source);
                }
                else
                {
                    // Built-in parameters get their type from the spec up front, and
                    // InitFromDefinition then sets Name and UnitType from the same definition.
                    param = InternParameter.Create(paramdef.BuiltInParameter, MPTypeUtils.ConvertFromSpecType(paramdef.GetDataType(), paramdef.Name), source, false);
                    param.InitFromDefinition(paramdef);
                }
            }

            // A shared parameter is never marked read-only here, even when Revit reports it as
            // read-only. This matches SetParameterValue, which also lets shared parameters past
            // its IsReadOnly check.
            param.Readonly = parameter.IsReadOnly && !parameter.IsShared;

            // if it is None, this most probably means family parameter in a family file
            if (parameter.Definition.GetDataType() == new ForgeTypeId())
            {
                switch (parameter.StorageType)
                {
                    case StorageType.Integer:
                        {
                            param.ParameterType = MParameterType.Integer;
                            break;
                        }
                    case StorageType.Double:
                        {
                            param.ParameterType = MParameterType.Number;
                            break;
                        }
                    default:
                        {
                            param.ParameterType = MParameterType.Text;
                            break;
                        }
                }
            }

            return param;
        }

        /// <summary>
        /// UnitType receives the definition's data-type spec, which later drives unit conversion
        /// and the unit list.
        /// </summary>
        public void InitFromDefinition(Definition paramdef)
        {
            Name = paramdef.Name;
            ParameterType = MPTypeUtils.ConvertFromSpecType(paramdef.GetDataType(), paramdef.Name);
            UnitType = paramdef.GetDataType();
        }

        /// <summary>
        /// A non-Element object reports "not present" instead of throwing, unlike InternGetValue
        /// and InternSetValue.
        /// </summary>
        protected override bool InternExistOn(object obj)
        {
            Element element = obj as Element;

            return element != null && (GetParameter(element) != null);
        }

        public override Type GetAttributeType()
        {
            return MPTypeUtils.GetDataType(ParameterType);
        }

        /// <summary>
        /// Non-Element input throws. When the attribute is joined and the instance yields null, the
        /// value is read from the element's type instead. An element without a type gets null from
        /// GetElement, so the fallback is skipped. Null here covers both a missing parameter and
        /// one with no value.
        /// </summary>
        protected override object InternGetValue(object obj)
        {
            if (!(obj is Element)) throw new InvalidArgumentException(string.Format(My.Resources.Resources.ElementParameter_R001, obj.GetType().Name));

            object value;

            Element targetelement = (Element)obj;

            value = GetParameterValue(targetelement);

            if (JoinedWithTypeParameter && value == null && targetelement.Document.GetElement(targetelement.GetTypeId()) != null)
            {
                value = GetParameterValue(targetelement.Document.GetElement(targetelement.GetTypeId()));
            }

            return value;
        }

        /// <summary>
        /// Appends a bracketed resource suffix to the base text while the attribute is joined with
        /// its type parameter.
        /// </summary>
        public override string DisplayText
        {
            get
            {
                string displaytext = base.DisplayText;

                if (JoinedWithTypeParameter)
                {
                    displaytext = displaytext + string.Format(" ({0})", My.Resources.Resources.ElementParameter_R009);
                }

                return displaytext;
            }
        }

        /// <summary>
        /// Like the getter, this rejects non-Element objects with an exception. Refusals for other
        /// reasons come back from SetParameterValue as false.
        /// </summary>
        protected override bool InternSetValue(object obj, object value)
        {
            if (!(obj is Element)) throw new InvalidArgumentException(string.Format(My.Resources.Resources.ElementParameter_R002, obj.GetType().Name));

            Element element = (Element)obj;

            return SetParameterValue(element, value);
        }

        /// <summary>
        /// Builds a multi-line description: the attribute class, then "label:name" plus a marker
        /// when the attribute is read-only or joined, then the spec label, then the joined note
        /// when it applies. If LabelUtils rejects the spec, the ParameterType name is printed in
        /// its place.
        /// </summary>
        public override string ToString()
        {
            string labelname = Wellalor.Tables.Utils.LabelHelper.GetLabelFor(Source);
            string displayname = Name;
            string extrainfo = (!Readonly & !JoinedWithTypeParameter) ? string.Empty : My.Resources.Resources.ObjectAttribute_R010;

            string paramname = string.Format("{0}:{1} {2}", labelname, displayname, extrainfo);

            StringBuilder stringBuilder = new StringBuilder();

            stringBuilder.AppendLine(GetAttributeClass());
            stringBuilder.AppendLine(paramname);
            if (UnitType is not null)
            {
                try
                {
                    stringBuilder.AppendLine(LabelUtils.GetLabelForSpec(UnitType));
                }
                catch (Exception)
                {
                    stringBuilder.AppendLine(ParameterType.ToString());
                }

            }
            else
            {
                stringBuilder.AppendLine(ParameterType.ToString());
            }

            if (JoinedWithTypeParameter)
            {
                stringBuilder.AppendLine(My.Resources.Resources.ElementParameter_R009);
            }

            return stringBuilder.ToString();
        }

        /// <summary>
        /// Copies only the type and unit from another ElementParameter. Any other attribute kind
        /// leaves this instance untouched.
        /// </summary>
        public override void InitDataFrom(ObjectAttribute objattr)
        {
            ElementParameter eleparam = objattr as ElementParameter;
            if (eleparam != null)
            {
                ParameterType = eleparam.ParameterType;
                UnitType = eleparam.UnitType;
            }
        }

        /// <summary>
        /// Returns null rather than an empty list in every case that has nothing to offer: no unit,
        /// a disposed spec id (IsValidObject false), a non-double attribute, or a spec with no
        /// valid units. Callers therefore only need a null check.
        /// </summary>
        public override List<EnumDisplayItem<UnitSymbol>> GetAvailableUnits()
        {
            if (UnitType is not null && UnitType.IsValidObject)
            {
                if (GetAttributeType() != typeof(double))
                {
                    return null;
                }

                List<EnumDisplayItem<UnitSymbol>> destination = new List<EnumDisplayItem<UnitSymbol>>();

                foreach (var item in UnitUtils.GetValidUnits(UnitType))
                {
                    // Each valid Revit unit becomes an item keyed by its symbol and labelled with
                    // Revit's unit name.
                    destination.Add(new EnumDisplayItem<UnitSymbol>(item.GetSymbolFromUnitType(), LabelUtils.GetLabelForUnit(item)));
                }

                if (destination.Count == 0)
                {
                    return null;
                }

                return destination;
            }

            return null;
        }

        /// <summary>
        /// Accepts any value whose string form parses as a double in the current culture. It
        /// converts only when the attribute is double-typed and has a spec, and otherwise returns
        /// the value unchanged, so text and integers pass through.
        /// </summary>
        public override object ConvertFromIntern(object value)
        {
            double internValue = 0;
            if (double.TryParse(Conversions.ToString(value), out internValue) && (GetAttributeType() == typeof(double) && UnitType is not null))
            {
                return internValue.ConvertFromInternalUnits(UnitType);
            }

            return value;
        }

        /// <summary>
        /// Inverse of ConvertFromIntern, with the same conditions; values that do not qualify are
        /// returned unchanged.
        /// </summary>
        public override object ConvertToIntern(object value)
        {
            double internValue = 0;
            if (double.TryParse(Conversions.ToString(value), out internValue) && (GetAttributeType() == typeof(double) && UnitType is not null))
            {
                return internValue.ConvertToInternalUnits(UnitType);
            }
            return value;
        }

        /// <summary>
        /// Runs only while Joinable is still null. A non-instance attribute is never joinable. An
        /// instance attribute is joinable only if allAttributes holds an entry that Equals a clone
        /// of itself re-sourced as Type. Setting false through the property also clears
        /// JoinedWithTypeParameter.
        /// </summary>
        public void CheckJoinable(List<ObjectAttribute> allAttributes)
        {
            if (!Joinable.HasValue)
            {
                if (Source != AttributeSource.Instance)
                {
                    Joinable = false;
                    return;
                }

                var clone = (ObjectAttribute)Clone();
                clone.Source = AttributeSource.Type;

                Joinable = allAttributes.FirstOrDefault(it => it.Equals(clone)) != null;
            }
        }

        /// <summary>
        /// Starts from the active UI document but switches to the first source element's document.
        /// It returns null if that first source is not an ElementObject. Material and Image types
        /// list their elements directly. Other lists depend on the built-in id or on a matching key
        /// schedule. Null means there is no pick list.
        /// </summary>
        public override IEnumerable<SmartObject> GetSelectionList(IEnumerable<SmartObject> sources)
        {
            Document doc = MyRegistry.ActiveUIDocument.Document;

            if (sources != null && sources.Count() > 0)
            {
                ElementObject srcobj = sources.First() as ElementObject;
                if (srcobj == null) return null;

                doc = srcobj.Element.Document;
            }

            IEnumerable<Element> elements = null;

            if (ParameterType == MParameterType.Material)
            {
                elements = doc.GetElements(typeof(Material));
            }
            else if (ParameterType == MParameterType.Image)
            {
                elements = doc.GetElements(typeof(ImageType));
            }

            if (elements == null)
            {
                if (this is InternParameter)
                {
                    var internparam = (InternParameter)this;

                    switch (internparam.BuiltinParameter)
                    {
                        case BuiltInParameter.ALL_MODEL_FAMILY_CATEGORY:
                            {
                                elements = doc.GetElements(BuiltInCategory.OST_Families, true);
                                break;
                            }
                        case BuiltInParameter.ROOM_ID_IN_PHASE:
                            {
                                elements = doc.GetElements(typeof(Phase));
                                break;
                            }
                        case BuiltInParameter.ELEM_PARTITION_PARAM:
                            {
                                // Worksets are not elements, so this case returns WorksetObject
                                // entries directly instead of falling through to the ElementObject
                                // wrapping at the end.
                                return RevitHelper.GetAllWorksetsOfWorksetKind(doc, WorksetKind.UserWorkset)
                                    .Select(it => new WorksetObject(it));
                            }
                        case BuiltInParameter.VIEW_TEMPLATE:
                            {
                                elements = doc.GetElements<View>().Where(it => it.IsTemplate);
                                break;
                            }
                        case BuiltInParameter.PHASE_CREATED:
                        case BuiltInParameter.PHASE_DEMOLISHED:
                            {
                                elements = doc.GetElements(typeof(Phase));
                                break;
                            }
                        case BuiltInParameter.STAIRS_BASE_LEVEL_PARAM:
                        case BuiltInParameter.STAIRS_TOP_LEVEL_PARAM:
                            {
                                elements = doc.GetElements(BuiltInCategory.OST_Levels, true);
                                break;
                            }
                        case BuiltInParameter.ELEM_TYPE_PARAM:
                            {
                                // Sources are resolved through GetObjectFromSource, and only
                                // Elements are kept. If sources is null, elementIds is null and
                                // the Count test below is false, so the category fallback applies.
                                List<ElementId> elementIds = sources?.Select(it => GetObjectFromSource(it))
                                                                    .Where(it => it is Element)
                                                                    .Cast<Element>()
                                                                    .Select(it => it.Id)
                                                                    .ToList();

                                if (elementIds?.Count > 0)
                                {
                                    // Lists the types that all given elements could be switched
                                    // to, as reported by Element.GetValidTypes.
                                    elements = Element.GetValidTypes(doc, elementIds).Select(it => doc.GetElement(it));
                                }
                                else if (Source == AttributeSource.Instance || Source == AttributeSource.Project)
                                {
                                    // default case
                                    var category = BuiltInCategory.INVALID;

                                    if (Source == AttributeSource.Project)
                                    {
                                        category = BuiltInCategory.OST_ProjectInformation;
                                    }
                                    // schedule may not be yet created. check if element collector has a category 
                                    else if (Host is TableColumn && ((TableColumn)Host).Table.Datasource is ElementCollection)
                                    {
                                        category = ((ElementCollection)((TableColumn)Host).Table.Datasource).CreationCategory;
                                    }

                                    switch (category)
                                    {
                                        // View-type candidates are limited to level-based view
                                        // family types.
                                        case BuiltInCategory.OST_Viewers:
                                            {
                                                elements = doc.GetElements<ViewFamilyType>().Where(it => it.IsLevelBasedViewType());
                                                break;
                                            }
                                        case BuiltInCategory.INVALID:
                                            {
                                                break;
                                            }
                                        default:
                                            {
                                                elements = doc.GetElements(category, false);
                                                break;
                                            }
                                    }
                                }

                                break;
                            }
                        case BuiltInParameter.ROOM_BASE_LEVEL_PARAM:
                        case BuiltInParameter.ROOM_UPPER_LEVEL:
                            {
                                elements = doc.GetElements(BuiltInCategory.OST_Levels, true);
                                break;
                            }
                        default:
                            {
                                // Other built-ins whose enum name ends in LEVEL_PARAM and whose
                                // type is Text are treated as level references.
                                if (internparam.BuiltinParameter.ToString().EndsWith("LEVEL_PARAM") && ParameterType == MParameterType.Text)
                                {
                                    elements = doc.GetElements(BuiltInCategory.OST_Levels, true);
                                }

                                break;
                            }
                    }
                }
                else if (this is ProjectParameter)
                {
                    // Matches a key schedule whose key parameter name equals this parameter's
                    // name, compared ordinally and so case-sensitively. Its rows become the
                    // candidates.
                    var vs = doc.GetElements<ViewSchedule>()
                        .FirstOrDefault(it => it.Definition.IsKeySchedule &&
                                        string.CompareOrdinal(it.KeyScheduleParameterName, Name) == 0);

                    if (vs is not null)
                    {
                        using (var collector = new FilteredElementCollector(doc, vs.Id))
                        {
                            // ToElements builds the list before the using block disposes the
                            // collector, so the list stays usable afterwards.
                            elements = collector.ToElements();
                        }
                    }
                }
            }

            // Every Element is wrapped so callers compare candidates by key string, as
            // GetElementFromValue does.
            if (elements != null) return elements.Select(it => new ElementObject(it));

            return null;
        }

        /// <summary>
        /// Joinable is assigned after JoinedWithTypeParameter, so a false Joinable also clears the
        /// joined flag on the clone.
        /// </summary>
        public override object Clone()
        {
            var res = (ElementParameter)base.Clone();
            res.ParameterType = ParameterType;
            res.UnitType = UnitType;
            res.JoinedWithTypeParameter = JoinedWithTypeParameter;
            res.Joinable = Joinable;
            return res;
        }

        /// <summary>
        /// A null element throws. A missing parameter, or one with HasValue false, returns null,
        /// which lets InternGetValue try the type fallback.
        /// </summary>
        private object GetParameterValue(Element element)
        {
            if (element is null)
            {
                throw new InvalidArgumentException(My.Resources.Resources.ElementParameter_R003);
            }

            Parameter param = GetParameter(element);

            if (param is not null && param.HasValue)
            {
                switch (param.StorageType)
                {
                    case StorageType.Integer:
                        {
                            int intval = param.AsInteger();

                            if (param.Definition.GetDataType() == SpecTypeId.Boolean.YesNo)
                            {
                                // A Yes/No integer becomes a bool: 0 is false and any other value
                                // is true.
                                return intval != 0;
                            }
                            else if (this is InternParameter && Constants.ShowValueStringBuiltinParameters.Contains(((InternParameter)this).BuiltinParameter))
                            {
                                // Listed built-ins are shown as Revit's display string instead of
                                // the raw integer.
                                return param.AsValueString();
                            }
                            else if (this is InternParameter && Constants.ColorBuiltinParameters.Contains(((InternParameter)this).BuiltinParameter))
                            {
                                // The integer's bytes are unpacked as R, G, B from the lowest byte
                                // up, and alpha is left at 255. For example, on a little-endian
                                // machine 0x00FF8040 gives R=0x40, G=0x80, B=0xFF.
                                // SetParameterValue packs colours in the same order.
                                var res = BitConverter.GetBytes(intval);
                                return System.Drawing.Color.FromArgb(res[0], res[1], res[2]);
                            }
                            else
                            {
                                return intval;
                            }
                        }
                    case StorageType.Double:
                        {
                            // With display units on, the internal double is converted to either
                            // the unit chosen in UnitOptions (symbol plus accuracy) or the spec's
                            // default unit. Otherwise the raw internal value is returned.
                            if (UseDisplayUnit)
                            {
                                if (UnitOptions is not null && !UnitOptions.UseDefault)
                                {
                                    return param.AsDouble().ConvertFromInternalUnits(Wellalor.Tables.RevitAddin.Utils.RevitHelper.GetUnitTypeFromSymbol(UnitOptions.Symbol, param.Definition.GetDataType()), UnitOptions.Accuracy);
                                }
                                else
                                {
                                    return param.AsDouble().ConvertFromInternalUnits(param.Definition.GetDataType());
                                }
                            }

                            return param.AsDouble();
                        }
                    case StorageType.String:
                        {
                            return param.AsString();
                        }
                    case StorageType.ElementId:
                        {
                            // Read first because it serves both as the "none" text and as the
                            // fallback when the referenced element cannot be resolved.
                            var valuestring = param.AsValueString();

                            if (param.AsElementId() == null || param.AsElementId() == ElementId.InvalidElementId)
                            {
                                // try to display empty null text value
                                Wellalor.Tables.RevitAddin.Utils.LabelHelper.SetNullText(this, valuestring);

                                return valuestring;
                            }

                            // an edge case
                            if (param.Definition is InternalDefinition)
                            {
                                switch (((InternalDefinition)param.Definition).BuiltInParameter)
                                {
                                    case BuiltInParameter.ID_PARAM:
                                        {
                                            // For the element-id parameter, the element's own id
                                            // value is returned.
                                            return element.Id.GetValue();
                                        }
                                    case BuiltInParameter.ELEM_FAMILY_PARAM:
                                        {
                                            return valuestring;
                                        }
                                }
                            }

                            // Other references resolve to the target element's full name; if the
                            // target is not found in the document, Revit's display string is used.
                            Autodesk.Revit.DB.Element sourceelem = element.Document.GetElement(param.AsElementId());

                            if (sourceelem is null)
                            {
                                return valuestring;
                            }

                            return sourceelem.GetFullName();
                        }
                    default:
                        {
                            // StorageType.None has nothing to read.
                            return null;
                        }
                }
            }

            return null;
        }

        /// <summary>
        /// Sets the parameter value
        /// </summary>
        /// <param name="element"></param>
        /// <param name="value">Acceptable values: int, bool, double, string</param>
        /// <returns></returns>
        private bool SetParameterValue(Element element, object value)
        {
            // The refusal order matters. A null element throws, while a missing parameter, a
            // read-only non-shared parameter or a type-joined attribute return false without
            // touching Revit. Joined attributes are refused because their value may come from the
            // type.
            if (element is null)
            {
                throw new Wellalor.Tables.Exceptions.InvalidArgumentException(My.Resources.Resources.ElementParameter_R004);
            }

            Parameter param = GetParameter(element);

            if (param is null)
            {
                return false;
            }
            else if (param.IsReadOnly && !param.IsShared || JoinedWithTypeParameter)
            {
                return false;
            }

            // check whether element can have different values of this parameter among the other items in the group
            // get only returns first item value in this case
            if (element.GroupId != ElementId.InvalidElementId)
            {
                if (this is InternParameter)
                {
                    var internparam = (InternParameter)this;

                    // In a group, a built-in parameter may be written only if it is one of these
                    // four; every other built-in is refused.
                    if (new List<BuiltInParameter>() { BuiltInParameter.ALL_MODEL_MARK,
                                                       BuiltInParameter.ALL_MODEL_TYPE_COMMENTS,
                                                       BuiltInParameter.ALL_MODEL_MODEL,
                                                       BuiltInParameter.ALL_MODEL_MANUFACTURER}.Contains(internparam.BuiltinParameter) == false)
                    {
                        return false;
                    }
                }
                else if (this is ProjectParameter)
                {
                    // A project parameter in a group is writable only if its definition varies
                    // across groups. The cast assumes an InternalDefinition.
                    if (((InternalDefinition)param.Definition).VariesAcrossGroups == false)
                    {
                        return false;
                    }
                }
                else if (this is SharedParameter)
                {
                    // A shared parameter is checked through its SharedParameterElement, looked up
                    // by GUID. A missing element also refuses the write.
                    var definition = SharedParameterElement.Lookup(element.Document, ((SharedParameter)this).Guid);
                    if (definition == null || !definition.GetDefinition().VariesAcrossGroups)
                    {
                        return false;
                    }
                }
            }

            // MP-2799: make sure hidden parameter's value is cleared if given value is null or empty
            if (value == null || string.IsNullOrEmpty(value.ToString()))
            {
                // For a shared parameter, param.Id is expected to be its SharedParameterElement. A
                // hide-when-empty parameter is cleared instead of being set to an empty value. Any
                // other null or empty value continues into the storage switch below.
                if (param.IsShared && ((SharedParameterElement)element.Document.GetElement(param.Id)).ShouldHideWhenNoValue())
                {
                    return param.ClearValue();
                }
            }

            switch (param.StorageType)
            {
                case StorageType.Integer:
                    {
                        // Conversions are tried in order: an exact int, a bool for Yes/No, a name
                        // lookup for value-string built-ins, a Color for colour built-ins, integer
                        // parsing, and finally Revit's own SetValueString.
                        if (value is int)
                        {
                            return param.Set((int)value);
                        }
                        else if (value is bool && param.Definition.GetDataType() == SpecTypeId.Boolean.YesNo)
                        {
                            if (Conversions.ToBoolean(value))
                            {
                                return param.Set(1);
                            }
                            else
                            {
                                return param.Set(0);
                            }
                        }
                        else if (this is InternParameter && Constants.ShowValueStringBuiltinParameters.Contains(((InternParameter)this).BuiltinParameter))
                        {
                            // has value string
                            // search for value string entered and use the found id
                            var id = GetIDFromValueString(element.Document, ((InternParameter)this).BuiltinParameter, Conversions.ToString(value));

                            if (id != null)
                            {
                                return param.Set(id.Value);
                            }
                            // else fall to the default
                        }
                        else if (this is InternParameter && Constants.ColorBuiltinParameters.Contains(((InternParameter)this).BuiltinParameter) && value is System.Drawing.Color)
                        {
                            // Packs R, G, B into the low three bytes with a zero top byte, the
                            // inverse of the read path. For example, R=0x40, G=0x80, B=0xFF gives
                            // 0x00FF8040 on little-endian machines.
                            var color = (System.Drawing.Color?)value ?? default;
                            return param.Set(BitConverter.ToInt32(new[] { color.R, color.G, color.B, (byte)0 }.ToList().ToArray(), 0));
                        }
                        else if (int.TryParse(Conversions.ToString(value), out int res))
                        {
                            return param.Set(res);
                        }

                        // default case
                        return param.SetValueString(Conversions.ToString(value));
                    }
                case StorageType.Double:
                    {
                        double valueToSet;

                        // Unlike the integer branch, a value that does not parse as a double
                        // throws instead of falling back to SetValueString.
                        if (value is double)
                        {
                            valueToSet = Conversions.ToDouble(value);
                        }
                        else if (!double.TryParse(Conversions.ToString(value), out valueToSet))
                        {
                            throw new InvalidArgumentException(My.Resources.Resources.ElementParameter_R006);
                        }

                        // This mirrors the read conversion in reverse. With display units off, the
                        // number is assumed to be in Revit internal units already.
                        if (UseDisplayUnit)
                        {
                            if (UnitOptions is not null && !UnitOptions.UseDefault)
                            {
                                valueToSet = UnitUtils.ConvertToInternalUnits(valueToSet, Wellalor.Tables.RevitAddin.Utils.RevitHelper.GetUnitTypeFromSymbol(UnitOptions.Symbol, param.Definition.GetDataType()));
                            }
                            else
                            {
                                valueToSet = UnitUtils.ConvertToInternalUnits(valueToSet, param.GetUnitTypeId());
                            }
                        }

                        return param.Set(valueToSet);
                    }
                case StorageType.String:
                    {
                        // String parameters take the value's string form as-is.
                        string strValue = Conversions.ToString(value);

                        return param.Set(strValue);
                    }
                case StorageType.ElementId:
                    {
                        string valuestr = Conversions.ToString(value);

                        // first figure out id of the value set
                        ElementId targetid = null;

                        // An empty string, or text equal to the "none" label recorded during
                        // reads, maps to InvalidElementId, which clears the reference.
                        if (string.IsNullOrEmpty(valuestr))
                        {
                            targetid = ElementId.InvalidElementId;
                        }
                        else
                        {
                            string textfornull = Wellalor.Tables.RevitAddin.Utils.LabelHelper.GetNullTextFor(this);

                            if (!string.IsNullOrEmpty(textfornull) && string.CompareOrdinal(valuestr, textfornull) == 0)
                            {
                                targetid = ElementId.InvalidElementId;
                            }
                            else
                            {
                                // Anything else is looked up by key string among the candidates
                                // that GetSelectionList offers for this element.
                                var elem = GetElementFromValue(element, Conversions.ToString(value));

                                if (elem != null)
                                {
                                    targetid = elem.Id;
                                }
                            }
                        }

                        // If no candidate matches, Revit is asked to parse the text itself. An
                        // exception is thrown only if Revit also rejects it.
                        if (targetid is null)
                        {
                            if (param.SetValueString(Conversions.ToString(value)))
                            {
                                return true;
                            }

                            throw new InvalidArgumentException(My.Resources.Resources.ElementParameter_R007);
                        }
                        else if (param.AsElementId() == targetid)
                        {
                            return false;
                        }

                        return param.Set(targetid);
                    }
                default:
                    {
                        throw new InvalidOperationException(string.Format(My.Resources.Resources.ElementParameter_R008, param.Definition.Name));
                    }
            }
        }

        /// <summary>
        /// Only the workset built-in is resolved: the user workset whose name matches ordinally
        /// supplies its integer id. Every other case returns null, which sends the caller to
        /// SetValueString.
        /// </summary>
        private int? GetIDFromValueString(Document doc, BuiltInParameter param, string value)
        {
            switch (param)
            {
                case BuiltInParameter.ELEM_PARTITION_PARAM:
                    {
                        var workset = RevitHelper
                                .GetAllWorksetsOfWorksetKind(doc, WorksetKind.UserWorkset)
                                .FirstOrDefault(it => String.CompareOrdinal(it.Name, value) == 0);

                        if (workset != null) return ((WorksetPreview)workset).Id.IntegerValue;
                        break;
                    }
                default:
                    {
                        break;
                    }
            }

            return null;
        }

        /// <summary>
        /// Passes the target element as the only source, so lists such as valid types are scoped to
        /// it. The first candidate whose key string matches exactly (ordinal) wins. Candidates that
        /// are not Elements, such as WorksetObject entries, yield null.
        /// </summary>
        private Element GetElementFromValue(Element sourceelem, string value)
        {
            var selection = this.GetSelectionList(new List<SmartObject>() { new ElementObject(sourceelem) });

            if (selection == null) return null;

            var target = selection.FirstOrDefault(it => string.CompareOrdinal(it.GetKeyString(), value) == 0);

            return target is not null && target.GetObject() is Element ? ((Element)target.GetObject()) : null;
        }
    }
}
