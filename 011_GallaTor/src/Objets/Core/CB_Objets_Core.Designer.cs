namespace GallaTor.Objets.Core {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_Objets_Core {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Objets_Core() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Objets.Core.CB_Objets_Core", typeof(CB_Objets_Core).Assembly);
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
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseEntityCollection_AddNewCore_NotSupportedException {
            get {
                return ResourceManager.GetString("BaseEntityCollection_AddNewCore_NotSupportedException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseEntityCollection_CheckReadOnly_NotSupportedException {
            get {
                return ResourceManager.GetString("BaseEntityCollection_CheckReadOnly_NotSupportedException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseUpdatableDataEntityCollection_SavingNotSupported {
            get {
                return ResourceManager.GetString("BaseUpdatableDataEntityCollection_SavingNotSupported", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DataEntity_DataLoadInvalidOperation {
            get {
                return ResourceManager.GetString("DataEntity_DataLoadInvalidOperation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DataEntity_ReloadCheck_Warn_Message {
            get {
                return ResourceManager.GetString("DataEntity_ReloadCheck_Warn_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DataEntity_ReloadCheck_Warn_Titel {
            get {
                return ResourceManager.GetString("DataEntity_ReloadCheck_Warn_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DataEntity_ReloadInvalidOperation {
            get {
                return ResourceManager.GetString("DataEntity_ReloadInvalidOperation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DataEntity_SetObjectDatabasePrimaryKeyValue_InvalidOperationException {
            get {
                return ResourceManager.GetString("DataEntity_SetObjectDatabasePrimaryKeyValue_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string SerializationException_BitsError {
            get {
                return ResourceManager.GetString("SerializationException_BitsError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string SerializationException_UnreachedDeserialisationProcess_BaseEntityCollection {
            get {
                return ResourceManager.GetString("SerializationException_UnreachedDeserialisationProcess_BaseEntityCollection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string SerializationException_UnreachedDeserialisationProcess_BaseGenericCollection {
            get {
                return ResourceManager.GetString("SerializationException_UnreachedDeserialisationProcess_BaseGenericCollection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string SerializationException_UnreachedSerialisationProcess_BaseEntityCollection {
            get {
                return ResourceManager.GetString("SerializationException_UnreachedSerialisationProcess_BaseEntityCollection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string SerializationException_UnreachedSerialisationProcess_BaseGenericCollection {
            get {
                return ResourceManager.GetString("SerializationException_UnreachedSerialisationProcess_BaseGenericCollection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_CheckAutorisationWhileValidation_Add_Refused {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_CheckAutorisationWhileValidation_Add_Refused", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_CheckAutorisationWhileValidation_Delete_Refused {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_CheckAutorisationWhileValidation_Delete_Refused", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_CheckAutorisationWhileValidation_Modify_Refused {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_CheckAutorisationWhileValidation_Modify_Refused", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_CheckAutorisationWhileValidation_Warn_Titel {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_CheckAutorisationWhileValidation_Warn_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_ReloadCheck_Warn_Message {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_ReloadCheck_Warn_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_SaveInvalidOperation {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_SaveInvalidOperation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_SaveToDatabase_ExceptionMessage {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_SaveToDatabase_ExceptionMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_SaveToDatabase_Exception_Titel {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_SaveToDatabase_Exception_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_WarnSuppressionImpossible {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_WarnSuppressionImpossible", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_WarnTitleIncoherente {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_WarnTitleIncoherente", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_WarnTitleSaisieIncomplete {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_WarnTitleSaisieIncomplete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_WarnTitleSaisieNonValide {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_WarnTitleSaisieNonValide", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdatableDataEntity_WarnTitleUidExists {
            get {
                return ResourceManager.GetString("UpdatableDataEntity_WarnTitleUidExists", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdateEntityCollectionException_InitializeMessage_Message1 {
            get {
                return ResourceManager.GetString("UpdateEntityCollectionException_InitializeMessage_Message1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdateEntityCollectionException_InitializeMessage_Message2 {
            get {
                return ResourceManager.GetString("UpdateEntityCollectionException_InitializeMessage_Message2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdateEntityCollectionException_InitializeMessage_Message3 {
            get {
                return ResourceManager.GetString("UpdateEntityCollectionException_InitializeMessage_Message3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string UpdateEntityCollectionException_InitializeMessage_Message4 {
            get {
                return ResourceManager.GetString("UpdateEntityCollectionException_InitializeMessage_Message4", resourceCulture);
            }
        }
    }
}
