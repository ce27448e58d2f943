/*
 * Nests the MyWebServices group in MyProject, where it is reached through MyProject.WebServices.
 * Its attribute names SoapHttpClientProtocol as the member type and names Create__Instance__ and
 * Dispose__Instance__ as the hooks that build and clear members. The object overrides forward to
 * the defaults, and the hiding GetType returns this type.
 */
namespace Wellalor.ApplicationToolkit.My
{
	
	
	internal sealed partial class MyProject {

		/// <summary>
		/// Module containing My.WebServices extensions.
		/// </summary>
		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
		[global::Microsoft.VisualBasic.MyGroupCollectionAttribute("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
		internal sealed class MyWebServices {

			[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
			[global::System.Diagnostics.DebuggerHidden()]
			public override bool Equals(object o) {
				// The argument goes through GetObjectValue, and equality stays the default
				// comparison from object.
				return base.Equals(global::System.Runtime.CompilerServices.RuntimeHelpers.GetObjectValue(o));
			}
			
			[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
			[global::System.Diagnostics.DebuggerHidden()]
			public override int GetHashCode() {
				return base.GetHashCode();
			}
			
			[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
			[global::System.Diagnostics.DebuggerHidden()]
			internal new global::System.Type GetType() {
				return typeof(global::Wellalor.ApplicationToolkit.My.MyProject.MyWebServices);
			}
			
			[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
			[global::System.Diagnostics.DebuggerHidden()]
			public override string ToString() {
				return base.ToString();
			}
			
			/// <summary>
			/// A null field gets a fresh T and an existing instance comes back unchanged; the
			/// object cast lets the null test compile for any T.
			/// </summary>
			[global::System.Diagnostics.DebuggerHidden()]
			private static T Create__Instance__<T>(T instance) where T: new() {
				if ((object)(instance) == null)
				{
					return new T();
				}
				else
				{
					return instance;
				}
			}
			
			/// <summary>
			/// Clears the caller's field by reference, so the next Create__Instance__ call builds a
			/// new object.
			/// </summary>
			[global::System.Diagnostics.DebuggerHidden()]
			private void Dispose__Instance__<T>(ref T instance) {
				instance = default(T);
			}
			
			[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
			[global::System.Diagnostics.DebuggerHidden()]
			public MyWebServices() {
			}
		}
	}
}
