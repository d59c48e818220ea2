namespace GallaTor.Winforms.Krypton {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class WelveLor {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal WelveLor() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Winforms.Krypton.CB.Winforms.Krypton", typeof(WelveLor).Assembly);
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
        
        internal static string KryptonConfigurationManager_ChangeMode_Abort {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Abort", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_Cancel {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Cancel", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_Close {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Close", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_Ignore {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Ignore", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_No {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_No", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_Ok {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Ok", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_Retry {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Retry", resourceCulture);
            }
        }
        
        internal static string KryptonConfigurationManager_ChangeMode_Yes {
            get {
                return ResourceManager.GetString("KryptonConfigurationManager_ChangeMode_Yes", resourceCulture);
            }
        }
    }
}
