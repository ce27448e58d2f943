/*
 * Exposes the Computer, Application, User and WebServices objects as static properties, each
 * created lazily on first read. Every property reads from its own static ThreadSafeObjectProvider,
 * which keeps the object in a ContextValue and builds it with new T() when that slot is empty.
 * Later reads in the same context return the same object rather than a fresh one, so state set on
 * it persists between calls.
 */
namespace Wellalor.ApplicationToolkit.My
{
	
	
	/// <summary>
	/// Module containing My.Project extensions.
	/// </summary>
	[global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "11.0.0.0")]
	[global::Microsoft.VisualBasic.HideModuleName()]
	internal sealed partial class MyProject {

		/// <summary>
		/// The provider fields are set up once with the class, but the objects they hand out are
		/// not made until the matching property is first read.
		/// </summary>
		private static readonly ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new ThreadSafeObjectProvider<MyComputer>();

		private static readonly ThreadSafeObjectProvider<MyApplication> m_AppObjectProvider = new ThreadSafeObjectProvider<MyApplication>();

		private static readonly ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.User> m_UserObjectProvider = new ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.User>();

		private static readonly ThreadSafeObjectProvider<MyProject.MyWebServices> m_MyWebServicesObjectProvider = new ThreadSafeObjectProvider<MyProject.MyWebServices>();

		[global::System.ComponentModel.Design.HelpKeyword("My.Computer")]
		internal static MyComputer Computer {
			[global::System.Diagnostics.DebuggerHidden()]
			get {
				// Creates the MyComputer on first access, and every later read in this context
				// returns that same object.
				return m_ComputerObjectProvider.GetInstance;
			}
		}

		[global::System.ComponentModel.Design.HelpKeyword("My.Application")]
		internal static MyApplication Application {
			[global::System.Diagnostics.DebuggerHidden()]
			get {
				return m_AppObjectProvider.GetInstance;
			}
		}

		[global::System.ComponentModel.Design.HelpKeyword("My.User")]
		internal static global::Microsoft.VisualBasic.ApplicationServices.User User {
			[global::System.Diagnostics.DebuggerHidden()]
			get {
				return m_UserObjectProvider.GetInstance;
			}
		}

		[global::System.ComponentModel.Design.HelpKeyword("My.WebServices")]
		internal static MyProject.MyWebServices WebServices {
			[global::System.Diagnostics.DebuggerHidden()]
			get {
				return m_MyWebServicesObjectProvider.GetInstance;
			}
		}
		
		[global::System.Runtime.InteropServices.ComVisible(false)]
		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
		internal sealed class ThreadSafeObjectProvider<T> where T : new() {

			/// <summary>
			/// Holds the lazily created object, which the provider only reads or writes through
			/// GetInstance.
			/// </summary>
			private readonly global::Microsoft.VisualBasic.MyServices.Internal.ContextValue<T> m_Context;

			[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
			[global::System.Diagnostics.DebuggerHidden()]
			public ThreadSafeObjectProvider() {
				this.m_Context = new global::Microsoft.VisualBasic.MyServices.Internal.ContextValue<T>();
			}
			
			internal T GetInstance {
				[global::System.Diagnostics.DebuggerHidden()]
				get {
					// An empty slot yields null, which triggers creation, and the new object is
					// stored back so the next read skips construction.
					T Instance = this.m_Context.Value;
					if ((Instance == null))
					{
						Instance =  new T();
						this.m_Context.Value = Instance;
					}
					return Instance;
				}
			}
		}
	}
}
