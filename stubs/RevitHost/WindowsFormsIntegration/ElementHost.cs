// Stand-in for WPF's WindowsFormsIntegration, which Mono lacks: a form control that holds a WPF element and draws nothing of it.
namespace System.Windows.Forms.Integration
{
    public class ElementHost : Control
    {
        public UIElement Child { get; set; }
    }
}
