using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Wellalor.Tables.Utils
{
    /// <summary>
    /// Helpers of the add-in's core library that the built classes call.
    /// </summary>
    public static class Helper
    {
        public static void ShowErrorDialog(Exception ex, IWin32Window owner = null)
        {
            XtraMessageBox.Show(owner, ex.Message + Environment.NewLine + Environment.NewLine + ex, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// The value of the public property of that name, or the default when the object has none.
        /// </summary>
        public static T GetProperty<T>(object obj, string name)
        {
            var property = obj.GetType().GetProperty(name);
            return property == null ? default(T) : (T)property.GetValue(obj);
        }
    }
}
