/*
 * Exposes the Visual Basic Computer device helpers, such as file system and clipboard access,
 * through an internal subclass that adds no members.
 */
namespace XMLConverter.My
{
	[global::System.CodeDom.Compiler.GeneratedCode("MyTemplate", "8.0.0.0")]
	[global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
	internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
	{
		/// <summary>
		/// The empty constructor relies on the base constructor, and DebuggerHidden stops the
		/// debugger from stepping into it.
		/// </summary>
		[global::System.Diagnostics.DebuggerHidden]
		[global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
		public MyComputer()
		{
		}
	}
}
