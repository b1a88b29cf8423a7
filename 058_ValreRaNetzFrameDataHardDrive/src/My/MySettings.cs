/*
 * Provides one shared settings object for the assembly, created when the type is first used and
 * reached through Default.
 */
using System.CodeDom.Compiler;

namespace ValreRa.NetzFrame.Data.HardDrive.My
{
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
	internal sealed partial class MySettings : global::System.Configuration.ApplicationSettingsBase {
		
		/// <summary>
		/// ApplicationSettingsBase.Synchronized wraps the instance so that calls from several
		/// threads are serialized; this single wrapped object is the one Default hands out.
		/// </summary>
		private static MySettings defaultInstance = ((MySettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings())));
		
#region "My.Settings Code"

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		public MySettings() {
		}

		public static MySettings Default {
			get {
				return defaultInstance;
			}
		}
		
#endregion

	}
}
