using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Microsoft.VisualBasic.CompilerServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using View = Autodesk.Revit.DB.View;

namespace Wellalor.Tables.RevitAddin.Dialogs
{
    [DesignerGenerated]
    public class ElementPreview : XtraForm
    {
        private IContainer components;

        [AccessedThroughProperty("ehElementPreviewHost")]
        private System.Windows.Forms.Integration.ElementHost _ehElementPreviewHost;

        private View _view;

        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ElementPreview));
            ehElementPreviewHost = new System.Windows.Forms.Integration.ElementHost();
            SuspendLayout();
            resources.ApplyResources(ehElementPreviewHost, "ehElementPreviewHost");
            ehElementPreviewHost.Name = "ehElementPreviewHost";
            ehElementPreviewHost.Child = (System.Windows.UIElement)null;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(ehElementPreviewHost);
            MinimizeBox = false;
            Name = "ElementPreview";
            ShowIcon = false;
            ResumeLayout(false);
        }

        internal virtual System.Windows.Forms.Integration.ElementHost ehElementPreviewHost
        {
            get
            {
                return _ehElementPreviewHost;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ehElementPreviewHost = value;
            }
        }

        public View RevitView
        {
            get
            {
                return _view;
            }
            set
            {
                if (value != null)
                {
                    if (_view != null && _view.Id != value.Id)
                        _view = value;
                    _view = value;
                }
            }
        }

        public ElementPreview(View uiview)
        {
            InitializeComponent();
            _view = uiview;
            ehElementPreviewHost.Child = new PreviewControl(uiview.Document, uiview.Id);
        }
    }
}
