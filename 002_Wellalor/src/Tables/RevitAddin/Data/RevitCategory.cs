/*
 * Wraps Revit categories as MCategory objects and builds lists of them, either by scanning a
 * category set with an optional material-quantity filter or by looking up given built-in
 * categories. Wrappers compare equal by the underlying category's id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Extensions;

namespace Wellalor.Tables.RevitAddin.Data
{
    public class RevitCategory : MCategory
    {
        /// <summary>
        /// Passes the full name as the display name and the Category itself, which Equals later
        /// casts back from ID.
        /// </summary>
        public RevitCategory(Category category) : base(category.GetFullName(), category)
        {
        }

        public static IEnumerable<MCategory> GetCategories(Categories allcategories, bool onlyHasMaterialQuantities)
        {
            var categories = new List<RevitCategory>();
            foreach (Category category in allcategories)
            {
                // Only negative-id categories are added at top level; a category with a
                // non-negative id is not added, but its subcategories are still scanned below.
                if (category.Id.GetValue() < 0)
                {
                    if (!onlyHasMaterialQuantities
                        || category.HasMaterialQuantities)
                    {
                        categories.Add(new RevitCategory(category));
                    }
                }

                foreach (Category cat in category.SubCategories.Cast<Category>())
                {
                    // Subcategories with a positive id are skipped; zero or negative ids reach the
                    // filter.
                    if (cat.Id.GetValue() > 0)
                    {
                        continue;
                    }

                    if (!onlyHasMaterialQuantities || cat.HasMaterialQuantities)
                    {
                        categories.Add(new RevitCategory(cat));
                    }
                }
            }
            return categories;
        }

        public static IEnumerable<MCategory> GetCategories(Categories allcategories, List<BuiltInCategory> biclist)
        {
            // A null list gives null, not an empty list; lookups that return null are left out.
            if (biclist == null)
            {
                return null;
            }
            var categories = new List<RevitCategory>();
            foreach (BuiltInCategory bic in biclist)
            {
                Category category = allcategories[bic];
                if (category != null)
                {
                    categories.Add(new RevitCategory(category));
                }
            }
            return categories;
        }

        public override bool Equals(object obj)
        {
            return obj is RevitCategory && ID != null && ((RevitCategory)obj).ID != null && ((Category)ID).Id.Equals(((Category)((RevitCategory)obj).ID).Id);
        }
    }
}
