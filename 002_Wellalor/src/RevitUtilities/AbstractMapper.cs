using System;
using System.Collections;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Microsoft.VisualBasic.CompilerServices;

namespace Wellalor.RevitUtilities
{
    /// <summary>
    /// provides the self storage of inherited class for the raw calculation
    /// </summary>
    public class AbstractMapper : IDisposable
    {
        /// <summary>
        /// Holds the mapped objects; disposable values are disposed when the mapper is cleared or
        /// disposed.
        /// </summary>
        protected Hashtable _mappedObjects;

        /// <summary>
        /// Create a new instance of AbstractMapper.
        /// </summary>
        public AbstractMapper()
        {
            _mappedObjects = new Hashtable();
            disposedValue = false;
        }

        public void Clear()
        {
            // Disposable values are disposed through a late-bound call before the table is
            // emptied, so Clear releases what the mapper holds.
            foreach (var value in _mappedObjects.Values)
            {
                if (value is IDisposable)
                    NewLateBinding.LateCall(value, null, "Dispose", new object[0], null, null, null, true);
            }
            _mappedObjects.Clear();
        }



        #region IDisposable Support
        // To detect redundant calls
        private bool disposedValue;

        /// <summary>
        /// class resource releasing
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                // Mapped values are disposed only on the explicit path where disposing is true.
                if (disposing && _mappedObjects != null)
                {
                    Clear();
                }
                // After disposal the table is null, so a later Clear or any use of _mappedObjects
                // throws.
                _mappedObjects = null;
            }
            // The flag makes repeated Dispose calls no-ops.
            this.disposedValue = true;
        }

        /// <summary>
        /// Dispose the instance what can resolved the original .Net proxy for Revit backend object
        /// </summary>
        public void Dispose()
        {
            // Do not change this code.  Put clean-up code in Dispose(ByVal disposing As Boolean) above.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
