/*
 * Derives an empty, editor-hidden subclass of the Visual Basic Computer device class, which
 * MyProject.Computer builds through this parameterless constructor the first time it is read in a
 * context.
 */
namespace Wellalor.ApplicationToolkit.My
{
	
	
	/// <summary>
	/// Module containing My.Computer extensions.
	/// </summary>
	[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "11.0.0.0")]
	internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer {

		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
		[global::System.Diagnostics.DebuggerHidden()]
		public MyComputer() {
		}
	}
}
