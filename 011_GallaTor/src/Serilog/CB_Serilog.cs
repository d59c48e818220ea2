using System.CodeDom;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace GallaTor.Serilog
{
    /// <summary>
    /// A generated strongly typed resource accessor. Hand edits are overwritten when the resources
    /// are regenerated.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class CB_Serilog
    {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Serilog()
        {
        }

        /// <summary>
        ///   Retourne l'instance de ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The lazy creation has no lock, so concurrent first calls can each build a
                // manager, and the last one stored wins.
                if (object.ReferenceEquals(resourceMan, null))
                {
                    // The base name must match the embedded resource's namespace and file name, or
                    // every lookup throws.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Serilog.CB_Serilog", typeof(CB_Serilog).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        ///   Remplace la propriété CurrentUICulture du thread actuel pour toutes
        ///   les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                // While this is null, lookups use the current thread's CurrentUICulture.
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à Enregistrer la configuration existante {ConfigName} a échoué en un système de configuration déjà existant.
        /// </summary>
        internal static string SerilogFactory_RegisterFromExistingConfiguration_InvalidOperationException
        {
            get
            {
                // The message contains a {ConfigName} placeholder that callers must fill.
                // GetString returns null if the key is missing from the resources.
                return ResourceManager.GetString("SerilogFactory_RegisterFromExistingConfiguration_InvalidOperationException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La modification de la configuration nomée {ConfigName} a échoué du fait de son absence.
        /// </summary>
        internal static string SerilogFactory_SetCurrentConfigName_InvalidOperationException
        {
            get
            {
                return ResourceManager.GetString("SerilogFactory_SetCurrentConfigName_InvalidOperationException", resourceCulture);
            }
        }

        /// <summary>
        ///   Recherche une chaîne localisée semblable à La configuration {ConfigName} demandée ne peut pas être supprimée des configuratoins utilisables du fait de son absence.
        /// </summary>
        internal static string SerilogFactory_UnregisterConfiguration_InvalidOperationException
        {
            get
            {
                return ResourceManager.GetString("SerilogFactory_UnregisterConfiguration_InvalidOperationException", resourceCulture);
            }
        }
    }
}
