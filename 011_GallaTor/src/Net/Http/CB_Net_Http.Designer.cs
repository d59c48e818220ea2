namespace GallaTor.Net.Http;


/// <summary>
///   Une classe de ressource fortement typée pour la recherche de chaînes localisées, etc.
/// </summary>
// Cette classe a été générée automatiquement par la classe StronglyTypedResourceBuilder
// à l'aide d'un outil, tel que ResGen ou Visual Studio.
// Pour ajouter ou supprimer un membre, modifiez votre fichier .ResX, puis réexécutez ResGen
// avec l'option /str ou régénérez votre projet VS.
[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
[global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
internal class CB_Net_Http {

    private static global::System.Resources.ResourceManager resourceMan;

    private static global::System.Globalization.CultureInfo resourceCulture;

    [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
    internal CB_Net_Http() {
    }

    /// <summary>
    ///   Retourne l'instance de ResourceManager mise en cache utilisée par cette classe.
    /// </summary>
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    internal static global::System.Resources.ResourceManager ResourceManager {
        get {
            if (object.ReferenceEquals(resourceMan, null)) {
                global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Net.Http.CB_Net_Http", typeof(CB_Net_Http).Assembly);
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
    internal static global::System.Globalization.CultureInfo Culture {
        get {
            return resourceCulture;
        }
        set {
            resourceCulture = value;
        }
    }

    /// <summary>
    ///   Recherche une chaîne localisée semblable à Un en-tête Http possédant la clé « {0} » a déjà été ajouté.
    /// </summary>
    internal static string ApiCall_AddHttpHeader_InvalidOperationException {
        get {
            return ResourceManager.GetString("ApiCall_AddHttpHeader_InvalidOperationException", resourceCulture);
        }
    }

    /// <summary>
    ///   Recherche une chaîne localisée semblable à La clé {0} pour ce paramètre a déjà été ajoutée.
    /// </summary>
    internal static string EndpointBuilder_AddParam_InvalidOperationException {
        get {
            return ResourceManager.GetString("EndpointBuilder_AddParam_InvalidOperationException", resourceCulture);
        }
    }
}
