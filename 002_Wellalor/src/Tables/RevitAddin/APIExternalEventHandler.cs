/*
 * Runs a queued modeless command on Revit's external-event thread. Execute reads whatever command
 * was last stored in MyRegistry.ModelessCommand, and for a RunActionWithProgress command unpacks
 * its arguments to run an action behind a progress bar. MyRegistry.InExternalEventHandler is true
 * only while that action runs, and any exception is shown in an error dialog instead of reaching
 * Revit.
 */
using Autodesk.Revit.UI;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.Utils;
using System;
using System.Linq;
using System.Windows.Forms;

namespace Wellalor.Tables.RevitAddin
{
    public class APIExternalEventHandler : IExternalEventHandler
    {
        public APIExternalEventHandler()
        {
        }

        public void Execute(UIApplication app)
        {
            // Take returns the stored command without clearing it, so a later event sees the same
            // data until Make replaces it.
            ModelessCommandData data = MyRegistry.ModelessCommand.Take();
            // Only RunActionWithProgress commands are handled; other types do nothing.
            switch (data.CommandType)
            {
                case ModelessCommandType.RunActionWithProgress:
                    try
                    {
                        MyRegistry.InExternalEventHandler = true;

                        // Arguments are read by position: [0] must be an Action, [1] an
                        // IWin32Window owner, [2] a value convertible to bool; a wrong type throws
                        // here and is caught below.
                        Helper.RunActionWithProgressBar((Action)data.Arguments[0], (IWin32Window)data.Arguments[1], Conversions.ToBoolean(data.Arguments[2]));
                    }
                    catch(Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        Exception e = ex;

                        Helper.ShowErrorDialog(e);

                        ProjectData.ClearProjectError();
                    }
                    finally
                    {
                        // Reset in finally so the flag is cleared after success, failure or an
                        // error dialog.
                        MyRegistry.InExternalEventHandler = false;
                    }
                    break;
            }
        }

        public string GetName()
        {
            return "Tables.APIExternalEventHandler";
        }
    }
}
