namespace Wellalor.Geometry
{
    /// <summary>
    /// class projectresult
    /// </summary>
    public class ProjectResult
    {
        /// <summary>
        /// parameter of projectresult
        /// </summary>
        public double Parameter;

        /// <summary>
        /// distance of projectresult
        /// </summary>
        public double Distance;

        /// <summary>
        /// internal constructor for class projectresult
        /// </summary>
        internal ProjectResult()
        {
        }
    }
}
