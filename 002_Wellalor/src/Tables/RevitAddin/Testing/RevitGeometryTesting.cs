/*
 * Lists geometry figures for the model elements in the active view, starting at the selected cell:
 * a header row, one row per element, then a total row. Each row holds name, id, unique id,
 * category and the counts of top-level geometry objects and of solids. It also holds centroid
 * length, volume and surface area of the first solid with positive area. AddCurvesAndSolids walks
 * the geometry, descending into geometry instances. A message box reports rows written and elapsed
 * seconds.
 */
using Autodesk.Revit.DB;
using DevExpress.Spreadsheet;
using System.Windows.Forms;
using DX = DevExpress.Spreadsheet;
using System.Diagnostics;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Structure;
using Wellalor.Tables.Extensions;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Testing
{
    static class RevitGeometryTesting
    {
        public static void ShowGeometry(Worksheet Worksheet, Document RevitDBDocument)
        {

            // Started before the elements are collected, so the reported duration covers both
            // collection and writing.
            Stopwatch stopWatch = Stopwatch.StartNew();
            int num = 0;

            // Cells
            int startrownum = Worksheet.SelectedCell.TopRowIndex;
            // The nine output columns run right from the selected cell; with the selection in
            // column 2, names go to column 2 and surface area to column 10.
            int startcolnum = Worksheet.SelectedCell.LeftColumnIndex;

            int headerrownum = startrownum;
            // The header occupies the selected row and data starts one row below it.
            int firstrow = startrownum + 1;
            // Placeholders; both are set only after the loop, from the final row counter.
            int lastrow = -1;
            int totalrow = -1;
            int rownum = firstrow;

            int nameCol = startcolnum;
            int idCol = startcolnum + 1;
            int uniqueIdCol = startcolnum + 2;
            int categoryCol = startcolnum + 3;
            int geometryObjectsCol = startcolnum + 4;
            int solidsCol = startcolnum + 5;
            int centroidLensCol = startcolnum + 6;
            int solidVolumeCol = startcolnum + 7;
            int surfaceAreaColumn = startcolnum + 8;
            
            List<Element> modelbasedvisibleviewelements = RevitHelper.GetModelbasedElements(RevitDBDocument, false, RevitDBDocument.ActiveView);
            // With no elements the method returns before writing anything, not even the header.
            if(modelbasedvisibleviewelements.Count == 0) {
                MessageBox.Show("No Elements.", My.MyProject.Application.Info.Title);
                return;
            }

            Worksheet[headerrownum, nameCol].SetValue("ElementName");
            Worksheet[headerrownum, idCol].SetValue("ID");
            Worksheet[headerrownum, uniqueIdCol].SetValue("UID");
            Worksheet[headerrownum, categoryCol].SetValue("Category");
            Worksheet[headerrownum, geometryObjectsCol].SetValue("GeometryObjects");
            Worksheet[headerrownum, solidsCol].SetValue("Solids");
            Worksheet[headerrownum, centroidLensCol].SetValue("CentroidLength");
            Worksheet[headerrownum, solidVolumeCol].SetValue("SolidVolume");
            Worksheet[headerrownum, surfaceAreaColumn].SetValue("SolidSurfaceArea");

            // Iterates a copied array of the collected list.
            foreach (Element e in modelbasedvisibleviewelements.ToArray()) {

                string elemstr = string.Empty;
                elemstr = e.Name;
                if (string.IsNullOrEmpty(elemstr))
                    elemstr = "<No Element Name available>";

                string categorystr = "<No Category Name available>";
                if (e.Category != null)
                    categorystr = e.Category.Name;

                Worksheet[rownum, nameCol].SetValue(elemstr);
                Worksheet[rownum, idCol].SetValue(e.Id.IntegerValue);
                Worksheet[rownum, uniqueIdCol].SetValue(e.UniqueId);
                Worksheet[rownum, categoryCol].SetValue(categorystr);

                int numOfGeoms = 0;
                int numOfSolids = 0;
                // Default Options are used to read the geometry.
                Autodesk.Revit.DB.Options geomOptions = new Autodesk.Revit.DB.Options();
                GeometryElement geomElement = e.get_Geometry(geomOptions);

                if (geomElement != null)
                {

                    Autodesk.Revit.DB.CurveArray curves = new Autodesk.Revit.DB.CurveArray();

                    List<Autodesk.Revit.DB.Solid> solids = new List<Autodesk.Revit.DB.Solid>();

                    AddCurvesAndSolids(geomElement, ref curves, ref solids);

                    // Count covers only the top-level objects of the geometry element, while the
                    // solid count includes solids found inside geometry instances; an element
                    // whose geometry is one instance holding three solids gets 1 and 3.
                    numOfGeoms = geomElement.Count();
                    numOfSolids = solids.Count;

                    if(solids.Count > 0)
                    {
                        // Solids with zero surface area are skipped; if none qualifies, the three
                        // measurement cells stay empty.
                        Autodesk.Revit.DB.Solid solid = solids.FirstOrDefault(it => it.SurfaceArea > 0);
                        if (solid != null)
                        {
                            // GetLength is the distance of the centroid from the origin.
                            Worksheet[rownum, centroidLensCol].SetValue(solid.ComputeCentroid().GetLength());
                            Worksheet[rownum, solidVolumeCol].SetValue(solid.Volume);
                            Worksheet[rownum, surfaceAreaColumn].SetValue(solid.SurfaceArea);
                        }
                    }
                }

                // Written outside the null check, so an element without geometry shows 0 and 0.
                Worksheet[rownum, geometryObjectsCol].SetValue(numOfGeoms);
                Worksheet[rownum, solidsCol].SetValue(numOfSolids);

                rownum++;
                num++;
            }

            // Total Row
            // Total sum
            lastrow = rownum - 1;

            // The total row sits directly below the last data row: selection at row 5 with three
            // elements gives header 5, data 6 to 8, total 9.
            totalrow = lastrow + 1;
            // FromLTRB takes left, top, right, bottom, so this range is the name column over the
            // data rows only.
            DX.CellRange range = Worksheet.Range.FromLTRB(nameCol, firstrow, nameCol, lastrow);
            Worksheet[totalrow, nameCol].SetFormula(Wellalor.Tables.Data.Formulas.SUM, range);
            // The "(total)" label goes into the column next to the formula, which is the ID
            // column.
            Worksheet[totalrow, nameCol + 1].SetValue("(total)");

            Worksheet[totalrow, nameCol].Font.Italic = true;
            Worksheet[totalrow, nameCol + 1].Font.Italic = true;

            // Format header
            for (int formatcolnum = startcolnum; formatcolnum <= startcolnum + 9; formatcolnum++)
            {
                // formatcolnum runs over ten columns, startcolnum through startcolnum + 9.
                Worksheet[headerrownum, formatcolnum].Font.Bold = true; // Make bold
                // AutoFit runs after all values are written so widths fit the final content.
                Worksheet.Columns[formatcolnum].AutoFit(); // Autofit
            }

            MessageBox.Show(string.Format("Number of Rows generated: {0} - Duration in Seconds: {1}", num, stopWatch.Elapsed.TotalSeconds));
        }

        private static int GetNumOfGeomObjs(GeometryElement geomElem)
        {
            Autodesk.Revit.DB.CurveArray curves = new Autodesk.Revit.DB.CurveArray();

            List<Autodesk.Revit.DB.Solid> solids = new List<Autodesk.Revit.DB.Solid>();

            AddCurvesAndSolids(geomElem, ref curves, ref solids);

            return 0;
        }

        /// <summary>
        /// Recursive walk that sorts geometry into the shared lists: curves are appended, solids
        /// added, and geometry instances expanded; other objects are ignored. Results from nested
        /// levels accumulate in the same lists passed down.
        /// </summary>
        private static void AddCurvesAndSolids(Autodesk.Revit.DB.GeometryElement geomElem, ref Autodesk.Revit.DB.CurveArray curves, ref List<Autodesk.Revit.DB.Solid> solids)
        {
            foreach (Autodesk.Revit.DB.GeometryObject geomObj in geomElem)
            {
                Autodesk.Revit.DB.Curve curve = geomObj as Autodesk.Revit.DB.Curve;

                if (curve != null)
                {
                    curves.Append(curve);
                }
                else
                {
                    Autodesk.Revit.DB.Solid solidObj = geomObj as Autodesk.Revit.DB.Solid;

                    if (solidObj != null)
                    {
                        solids.Add(solidObj);
                    }
                    else
                    {
                        Autodesk.Revit.DB.GeometryInstance gi = geomObj as Autodesk.Revit.DB.GeometryInstance;
                        if (gi != null) {
                            // Recurses into the instance's geometry so solids nested inside
                            // families are counted too.
                            AddCurvesAndSolids(gi.GetInstanceGeometry(gi.Transform), ref curves, ref solids);
                        }
                    }
                }
            }
        }
    }
}
