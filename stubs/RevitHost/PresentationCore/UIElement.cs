// Stand-in for WPF's UIElement (PresentationCore), which Mono lacks: the type a WPF control hosted in a form derives from.
namespace System.Windows
{
    public class UIElement { }
}
