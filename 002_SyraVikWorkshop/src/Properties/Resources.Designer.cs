namespace SyraVik.Workshop.Properties {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("SyraVik.Workshop.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static System.Drawing.Icon Apps_Folder {
            get {
                object obj = ResourceManager.GetObject("Apps_Folder", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static string BackUpFolderName {
            get {
                return ResourceManager.GetString("BackUpFolderName", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Broom {
            get {
                object obj = ResourceManager.GetObject("Broom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Icon SyraVikLogView_BIG {
            get {
                object obj = ResourceManager.GetObject("SyraVikLogView_BIG", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static System.Drawing.Icon SyraVikLogView_MID {
            get {
                object obj = ResourceManager.GetObject("SyraVikLogView_MID", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Checked16x16 {
            get {
                object obj = ResourceManager.GetObject("Checked16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Checked32x32 {
            get {
                object obj = ResourceManager.GetObject("Checked32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Close16x16 {
            get {
                object obj = ResourceManager.GetObject("Close16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Close512х512 {
            get {
                object obj = ResourceManager.GetObject("Close512х512", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap CrossWithPadding16x16 {
            get {
                object obj = ResourceManager.GetObject("CrossWithPadding16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap CrossWithPadding32x32 {
            get {
                object obj = ResourceManager.GetObject("CrossWithPadding32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DownArrow16x16 {
            get {
                object obj = ResourceManager.GetObject("DownArrow16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Download16x16 {
            get {
                object obj = ResourceManager.GetObject("Download16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Download32x32 {
            get {
                object obj = ResourceManager.GetObject("Download32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DownloadBox16x16 {
            get {
                object obj = ResourceManager.GetObject("DownloadBox16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap DownloadBox512x512 {
            get {
                object obj = ResourceManager.GetObject("DownloadBox512x512", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Ethernet {
            get {
                object obj = ResourceManager.GetObject("Ethernet", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string eula {
            get {
                return ResourceManager.GetString("eula", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Export16x16 {
            get {
                object obj = ResourceManager.GetObject("Export16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Export32x32 {
            get {
                object obj = ResourceManager.GetObject("Export32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string ExtensionCan {
            get {
                return ResourceManager.GetString("ExtensionCan", resourceCulture);
            }
        }
        
        internal static string ExtensionCsv {
            get {
                return ResourceManager.GetString("ExtensionCsv", resourceCulture);
            }
        }
        
        internal static string ExtensionFilter {
            get {
                return ResourceManager.GetString("ExtensionFilter", resourceCulture);
            }
        }
        
        internal static string ExtensionProject {
            get {
                return ResourceManager.GetString("ExtensionProject", resourceCulture);
            }
        }
        
        internal static string ExtensionsLog {
            get {
                return ResourceManager.GetString("ExtensionsLog", resourceCulture);
            }
        }
        
        internal static string ExtensionXlsx {
            get {
                return ResourceManager.GetString("ExtensionXlsx", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap File {
            get {
                object obj = ResourceManager.GetObject("File", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FileCAN16x16 {
            get {
                object obj = ResourceManager.GetObject("FileCAN16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FileCAN512x512 {
            get {
                object obj = ResourceManager.GetObject("FileCAN512x512", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FileCWP {
            get {
                object obj = ResourceManager.GetObject("FileCWP", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FileLog {
            get {
                object obj = ResourceManager.GetObject("FileLog", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Filter16x16 {
            get {
                object obj = ResourceManager.GetObject("Filter16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap FolderWithGear {
            get {
                object obj = ResourceManager.GetObject("FolderWithGear", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string Icon16x16 {
            get {
                return ResourceManager.GetString("Icon16x16", resourceCulture);
            }
        }
        
        internal static string Icon32x32 {
            get {
                return ResourceManager.GetString("Icon32x32", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap Import16x16 {
            get {
                object obj = ResourceManager.GetObject("Import16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Import32x32 {
            get {
                object obj = ResourceManager.GetObject("Import32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static string LastFiles {
            get {
                return ResourceManager.GetString("LastFiles", resourceCulture);
            }
        }
        
        internal static System.Drawing.Bitmap LogFile16x16 {
            get {
                object obj = ResourceManager.GetObject("LogFile16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Logo {
            get {
                object obj = ResourceManager.GetObject("Logo", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Message16x16 {
            get {
                object obj = ResourceManager.GetObject("Message16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Pause16x16 {
            get {
                object obj = ResourceManager.GetObject("Pause16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Play16x16 {
            get {
                object obj = ResourceManager.GetObject("Play16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Plus16x16 {
            get {
                object obj = ResourceManager.GetObject("Plus16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Plus32x32 {
            get {
                object obj = ResourceManager.GetObject("Plus32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap PushPin16x16 {
            get {
                object obj = ResourceManager.GetObject("PushPin16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap PushPin32x32 {
            get {
                object obj = ResourceManager.GetObject("PushPin32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap PushPin32x321 {
            get {
                object obj = ResourceManager.GetObject("PushPin32x321", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap SettingGears {
            get {
                object obj = ResourceManager.GetObject("SettingGears", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Stop16x16 {
            get {
                object obj = ResourceManager.GetObject("Stop16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap TwoDownArrow16x16 {
            get {
                object obj = ResourceManager.GetObject("TwoDownArrow16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap TwoDownArrow16x161 {
            get {
                object obj = ResourceManager.GetObject("TwoDownArrow16x161", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap TwoDownArrow32x32 {
            get {
                object obj = ResourceManager.GetObject("TwoDownArrow32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap TwoUpArrow16x16 {
            get {
                object obj = ResourceManager.GetObject("TwoUpArrow16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap TwoUpArrow32x32 {
            get {
                object obj = ResourceManager.GetObject("TwoUpArrow32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Icon UnknownDrive {
            get {
                object obj = ResourceManager.GetObject("UnknownDrive", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap UnpushPin16x16 {
            get {
                object obj = ResourceManager.GetObject("UnpushPin16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap UnpushPin32x32 {
            get {
                object obj = ResourceManager.GetObject("UnpushPin32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap UnpushPin32x321 {
            get {
                object obj = ResourceManager.GetObject("UnpushPin32x321", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap UpArrow16x16 {
            get {
                object obj = ResourceManager.GetObject("UpArrow16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap UpArrow32x32 {
            get {
                object obj = ResourceManager.GetObject("UpArrow32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Upload16x16 {
            get {
                object obj = ResourceManager.GetObject("Upload16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Upload32x32 {
            get {
                object obj = ResourceManager.GetObject("Upload32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Window16x16 {
            get {
                object obj = ResourceManager.GetObject("Window16x16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Window32x32 {
            get {
                object obj = ResourceManager.GetObject("Window32x32", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
