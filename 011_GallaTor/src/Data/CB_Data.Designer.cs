namespace GallaTor.Data {
    /// <summary>
    ///   Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class CB_Data {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal CB_Data() {
        }
        
        /// <summary>
        ///   Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GallaTor.Data.CB_Data", typeof(CB_Data).Assembly);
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
        internal static string BaseDatabaseChecker_InternalCheckDatabaseServer_DbBeginTests_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabaseServer_DbBeginTests_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabaseServer_DbConnectError_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabaseServer_DbConnectError_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabaseServer_DbConnectError_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabaseServer_DbConnectError_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_BaseDatabaseChecker_InternalCheckDatabase_WarnDbOlderThanComponents_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_BaseDatabaseChecker_InternalCheckDatabase_WarnDbOlderThanComponents_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_CurrentVersion_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_CurrentVersion_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_DbCheckFailed_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_DbCheckFailed_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_DbTestsFailed_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_DbTestsFailed_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_DbTestsSuccess_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_DbTestsSuccess_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_SearchDbVersion_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_SearchDbVersion_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_UnableToVerifyDb_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_UnableToVerifyDb_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_WarnDbNewerThanComponents_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_WarnDbNewerThanComponents_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_Warn_DebugSuffix_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_Warn_DebugSuffix_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseChecker_InternalCheckDatabase_Warn_ReleaseSuffix_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseChecker_InternalCheckDatabase_Warn_ReleaseSuffix_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseSettings_SettingsMissing {
            get {
                return ResourceManager.GetString("BaseDatabaseSettings_SettingsMissing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_Action_DbIsUpToDate {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_Action_DbIsUpToDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_Action_DbNewerThanDll {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_Action_DbNewerThanDll", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_Action_DbVersionNotFound {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_Action_DbVersionNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_Action_NeedsUpdate {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_Action_NeedsUpdate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_Action_NeedsUpdateButRequirementsFail {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_Action_NeedsUpdateButRequirementsFail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_Action_Unknown {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_Action_Unknown", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_CheckModules_PreparingModuleTest {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_CheckModules_PreparingModuleTest", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_CheckModules_RunningModuleTests {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_CheckModules_RunningModuleTests", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_MajDB_UpdateFailed_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_MajDB_UpdateFailed_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_MajDB_UpdateFailed_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_MajDB_UpdateFailed_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_MajDB_UpdateRefused_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_MajDB_UpdateRefused_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_MajDB_UpdateRunning {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_MajDB_UpdateRunning", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestEnd_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestEnd_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestFailed_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestFailed_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestFailed_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestFailed_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestInfo_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestInfo_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestNoSql_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestNoSql_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestNoSql_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestNoSql_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestSuccess_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestSuccess_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTestSuccess_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTestSuccess_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTest_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTest_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunCheckModules_ModuleTesting {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunCheckModules_ModuleTesting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateInfo_LogMessage {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateInfo_LogMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateInfo_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateInfo_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateNoSql_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateNoSql_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateSuccess_Message {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateSuccess_Message", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_RunUpdate_DbUpdateSuccess_Titel {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_RunUpdate_DbUpdateSuccess_Titel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BaseDatabaseUpgrader_UpdateDatabase_PreparingUpdate {
            get {
                return ResourceManager.GetString("BaseDatabaseUpgrader_UpdateDatabase_PreparingUpdate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string BeginLogging_ApplicationStarting {
            get {
                return ResourceManager.GetString("BeginLogging_ApplicationStarting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string CheckResult_AddCount_InvalidOperationException {
            get {
                return ResourceManager.GetString("CheckResult_AddCount_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string CheckResult_ToString {
            get {
                return ResourceManager.GetString("CheckResult_ToString", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DBVersion_New_InvalidOperationException {
            get {
                return ResourceManager.GetString("DBVersion_New_InvalidOperationException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DatabaseConnectParams_NomServeurPlusDB_ServerDb {
            get {
                return ResourceManager.GetString("DatabaseConnectParams_NomServeurPlusDB_ServerDb", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string DatabaseConnectParams_NomServeurPlusDB_ServerDbInstance {
            get {
                return ResourceManager.GetString("DatabaseConnectParams_NomServeurPlusDB_ServerDbInstance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string Erreur {
            get {
                return ResourceManager.GetString("Erreur", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string Information {
            get {
                return ResourceManager.GetString("Information", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string Ok {
            get {
                return ResourceManager.GetString("Ok", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Recherche une chaîne localisée semblable à .
        /// </summary>
        internal static string VersionDb_New_InvalidOperationException {
            get {
                return ResourceManager.GetString("VersionDb_New_InvalidOperationException", resourceCulture);
            }
        }
    }
}
