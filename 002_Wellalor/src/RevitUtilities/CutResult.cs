/*
 * Holds a cut face with its boundary loops and area; the constructor copies the outer boundary
 * collection into a new list, but each inner point list is still shared with the caller.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Wellalor.RevitUtilities
{
    public class CutResult
    {
        private Face _cutFace;
        private double _area;
        List<List<XYZ>> _boundary;

        public CutResult(Face cutface, ICollection<List<XYZ>> boundary, double area)
        {
            _cutFace = cutface;
            _boundary = new List<List<XYZ>>(boundary);
            _area = area;
        }

        public Face CutFace
        {
            get { return _cutFace; }
        }

        public List<List<XYZ>> Boundary
        {
            get { return _boundary; }
        }

        public double Area
        {
            get { return _area; }
        }
    }

}
