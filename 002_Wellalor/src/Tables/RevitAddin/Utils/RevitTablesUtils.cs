/*
 * Collects the distinct, sorted names of the categories that shared parameters are bound to in a
 * Revit document. It also builds fresh lists of extra table attributes for families, views,
 * materials, revisions, sheets and graphics styles. These attributes are Revit API class
 * properties or special parameters, and most are tagged as filterable. A lookup helper finds an
 * attribute's data entry in a list, checks that it exists and has a value, and can remove it. The
 * methods share no state, and each factory returns a new list on every call.
 */
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.Exceptions;
using Wellalor.Tables.RevitAddin.Data;
using Wellalor.Tables.RevitAddin.My.Resources;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Wellalor.Tables.RevitAddin.Utils
{
    static class RevitTablesUtils
    {
        /// <summary>
        /// Walks every SharedParameterElement and looks up its definition in the document's
        /// ParameterBindings map. For element bindings (instance or type), it gathers the bound
        /// category names. Returns an empty list when nothing is bound.
        /// </summary>
        public static List<string> GetBindedCategoryNames(Document RevitDBDocument)
        {
            var sparamElements = new List<SharedParameterElement>();
            var CategoryNames = new List<string>();
            BindingMap paramBindingMap = RevitDBDocument.ParameterBindings;
            FilteredElementCollector sparamCollector = new FilteredElementCollector(RevitDBDocument);
            sparamElements = sparamCollector.OfClass(typeof(SharedParameterElement)).WhereElementIsNotElementType().Cast<SharedParameterElement>().ToList();
            // The collector is disposed only after ToList has materialised the elements, so the
            // loop below no longer depends on it.
            sparamCollector.Dispose();
            foreach (SharedParameterElement sparamElement in sparamElements)
            {
                // A shared parameter that is not bound to any category gives null here and is
                // skipped.
                Binding paramBinding = paramBindingMap.get_Item(sparamElement.GetDefinition());
                if (paramBinding != null)
                {
                    var elementBinding = paramBinding as ElementBinding;
                    if (elementBinding != null)
                    {
                        foreach (Category category in elementBinding.Categories)
                        {
                            // The Contains check keeps each category name once, even when several
                            // parameters are bound to the same category.
                            if (!CategoryNames.Contains(category.Name))
                                CategoryNames.Add(category.Name);
                        }
                    }
                }
            }
            // Sorting uses the default string comparer; on an empty list the call is simply
            // skipped.
            if (CategoryNames.Count > 0)
                CategoryNames.Sort();
            return CategoryNames;
        }

        /// <summary>
        /// Of the four attributes, only the last one, CountOfInstance, is tagged HAVE_FILTER. The
        /// first three keep whatever tag their constructors give them.
        /// </summary>
        public static List<ObjectAttribute> CreateExtraAttributesOfFamily()
        {
            var attrs = new List<ObjectAttribute>();
            attrs.Add(new RevitClassProperty(typeof(Family), "FamilyCategory"));
            attrs.Add(new RevitClassProperty(typeof(Family), "ShowSpatialElementCalculationPoint"));
            attrs.Add(SpecialParameter.Create(SpecialParameterType.Family_Category_Type));
            attrs.Add(SpecialParameter.Create(SpecialParameterType.CountOfInstance));
            // Last() is CountOfInstance here, because it was added on the line just above.
            attrs.Last<ObjectAttribute>().FilterTag = AttributeFilterTag.HAVE_FILTER;
            return attrs;
        }

        public static List<ObjectAttribute> CreateExtraAttributesOfView()
        {
            var attrs = new List<ObjectAttribute>();
            attrs.Add(new RevitClassProperty(typeof(View), "IsTemplate"));
            attrs.Add(new RevitClassProperty(typeof(View), "Title"));
            attrs.Add(new RevitClassProperty(typeof(View), "AreAnalyticalModelCategoriesHidden"));
            attrs.Add(new RevitClassProperty(typeof(View), "AreAnnotationCategoriesHidden"));
            attrs.Add(new RevitClassProperty(typeof(View), "AreImportCategoriesHidden"));
            attrs.Add(new RevitClassProperty(typeof(View), "AreModelCategoriesHidden"));
            attrs.Add(new RevitClassProperty(typeof(View), "ArePointCloudsHidden"));
            attrs.Add(new RevitClassProperty(typeof(View), "CropBoxActive"));
            attrs.Add(new RevitClassProperty(typeof(View), "CropBoxVisible"));
            attrs.Add(new RevitClassProperty(typeof(View), "IsAssemblyView"));
            attrs.Add(new RevitClassProperty(typeof(View), "RevealConstraintsMode"));
            attrs.Add(new RevitClassProperty(typeof(View), "ShadowIntensity"));
            attrs.Add(new RevitClassProperty(typeof(View), "SunlightIntensity"));
            // Unlike the family list, every one of the thirteen view properties is tagged as
            // filterable.
            attrs.ForEach(it => it.FilterTag = AttributeFilterTag.HAVE_FILTER);
            return attrs;
        }

        public static List<ObjectAttribute> CreateExtraAttributesOfMaterial()
        {
            var attrs = new List<ObjectAttribute>();
            attrs.Add(new RevitClassProperty(typeof(Material), "MaterialCategory"));
            attrs.Add(new RevitClassProperty(typeof(Material), "MaterialClass"));
            attrs.Add(new RevitClassProperty(typeof(Material), "Shininess"));
            attrs.Add(new RevitClassProperty(typeof(Material), "Smoothness"));
            attrs.Add(new RevitClassProperty(typeof(Material), "Transparency"));
            attrs.ForEach(it => it.FilterTag = AttributeFilterTag.HAVE_FILTER);
            return attrs;
        }


        /// <summary>
        /// Each revision property gets, as a third constructor argument, the localized label that
        /// LabelUtils returns for the matching built-in revision parameter.
        /// </summary>
        public static List<ObjectAttribute> CreateExtraAttributesOfRevision()
        {
            var attrs = new List<ObjectAttribute>();
            string category_description = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_REVISION_DESCRIPTION);
            string category_issued = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_REVISION_ISSUED);
            string category_issuedBy = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_REVISION_ISSUED_BY);
            string category_issuedTo = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_REVISION_ISSUED_TO);
            string category_revisionDate = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_REVISION_DATE);
            string category_no = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_REVISION_NUM);
            string category_seqNo = LabelUtils.GetLabelFor(BuiltInParameter.PROJECT_REVISION_SEQUENCE_NUM);
            attrs.Add(new RevitClassProperty(typeof(Revision), "Description", category_description));
            attrs.Add(new RevitClassProperty(typeof(Revision), "Issued", category_issued));
            attrs.Add(new RevitClassProperty(typeof(Revision), "IssuedBy", category_issuedBy));
            attrs.Add(new RevitClassProperty(typeof(Revision), "IssuedTo", category_issuedTo));
            attrs.Add(new RevitClassProperty(typeof(Revision), "RevisionDate", category_revisionDate));
            attrs.Add(new RevitClassProperty(typeof(Revision), "RevisionNumber", category_no));
            attrs.Add(new RevitClassProperty(typeof(Revision), "SequenceNumber", category_seqNo));

            attrs.ForEach(it => it.FilterTag = AttributeFilterTag.HAVE_FILTER);
            return attrs;
        }

        /// <summary>
        /// Sheet attributes are two special parameters rather than class properties, and both are
        /// tagged.
        /// </summary>
        public static List<ObjectAttribute> CreateExtraAttributesOfSheet()
        {
            var attrs = new List<ObjectAttribute>();
            attrs.Add(SpecialParameter.Create(SpecialParameterType.Sheet_PlacedViews));
            attrs.Add(SpecialParameter.Create(SpecialParameterType.Sheet_CountOfViews));
            attrs.ForEach(it => it.FilterTag = AttributeFilterTag.HAVE_FILTER);
            return attrs;
        }

        public static List<ObjectAttribute> CreateExtraAttributesOfGraphicStyles()
        {
            var attrs = new List<ObjectAttribute>();
            attrs.Add(new RevitClassProperty(typeof(GraphicsStyle), "GraphicsStyleCategory"));
            attrs.Add(new RevitClassProperty(typeof(GraphicsStyle), "GraphicsStyleType"));
            // This attribute reads Category.Parent, not a GraphicsStyle property. Its Parent is
            // set below to a GraphicsStyleCategory property, whose Revit type is Category.
            attrs.Add(new RevitClassProperty(typeof(Category), "Parent"));
            attrs.ForEach(it => it.FilterTag = AttributeFilterTag.HAVE_FILTER);
            // This runs after ForEach, so the tag is applied to the Category.Parent attribute
            // itself and not to the new Parent object.
            attrs.Last<ObjectAttribute>().Parent = new RevitClassProperty(typeof(GraphicsStyle), "GraphicsStyleCategory");
            return attrs;
        }

        /// <summary>
        /// Finds the first data entry whose Attribute equals objAttr. If none is found, it returns
        /// null when required is false; otherwise it throws InvalidDataException naming the
        /// attribute's Text. For example, with required false and the attribute absent, the result
        /// is null whatever allowNothing is.
        /// </summary>
        public static ObjectAttributeData GetAttributeData(List<ObjectAttributeData> datalist, ObjectAttribute objAttr, bool removefromList, bool allowNothing = false,
            bool required = true)
        {
            // Matching relies on ObjectAttribute.Equals. If the list holds duplicates, only the
            // first is checked and removed.
            ObjectAttributeData att = datalist.FirstOrDefault(it => it.Attribute.Equals(objAttr));
            if (att == null)
            {
                if (required == false)
                {
                    return null;
                }
                else
                {
                    throw new InvalidDataException(string.Format(Resources.ElementCollection_R024, 
                        objAttr.Text));
                }
            }
            if (allowNothing == false)
            {
                // A value whose ToString gives an empty string counts as empty too, so it fails
                // the same way as null.
                if (att.Value == null || string.IsNullOrEmpty(att.Value.ToString()))
                {
                    throw new AttributeException(string.Format(Resources.ElementCollection_R025,
                        objAttr.Text), att);
                }
            }
            if (removefromList == true)
            {
                // Removal happens only after both checks pass, so any exception thrown above
                // leaves datalist unchanged.
                datalist.Remove(att);
            }
            return att;
        }
    }
}
