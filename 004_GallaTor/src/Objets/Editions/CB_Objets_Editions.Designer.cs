namespace GallaTor.Objets.Editions;

using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
[DebuggerNonUserCode]
internal class CB_Objets_Editions
{
    private static ResourceManager? resourceMan;

    private static CultureInfo? resourceCulture;

    internal CB_Objets_Editions()
    {
    }

    [EditorBrowsable(EditorBrowsableState.Advanced)]
    internal static ResourceManager ResourceManager
    {
        get
        {
            if (resourceMan is null)
            {
                ResourceManager temp = new("GallaTor.GallaTor.Objets.Editions.CB_Objets_Editions", typeof(CB_Objets_Editions).Assembly);
                resourceMan = temp;
            }
            return resourceMan;
        }
    }

    [EditorBrowsable(EditorBrowsableState.Advanced)]
    internal static CultureInfo? Culture
    {
        get => resourceCulture;
        set => resourceCulture = value;
    }

    #region Membres statiques

    internal static string BaseOfficeInteropPublipostage_OpenOfficeProgs_StartingApp => ResourceManager.GetString("BaseOfficeInteropPublipostage_OpenOfficeProgs_StartingApp", resourceCulture);

    internal static string BaseOfficeOpenXmlPublipostage_OpenOfficeProgs_StartingApp => ResourceManager.GetString("BaseOfficeOpenXmlPublipostage_OpenOfficeProgs_StartingApp", resourceCulture);

    internal static string BaseOfficePublipostage_InternalSaveAsWordFile_CloturePublipostage => ResourceManager.GetString("BaseOfficePublipostage_InternalSaveAsWordFile_CloturePublipostage", resourceCulture);

    internal static string BaseOfficePublipostage_InternalSaveAsWordFile_EnregistrementEnCours => ResourceManager.GetString("BaseOfficePublipostage_InternalSaveAsWordFile_EnregistrementEnCours", resourceCulture);

    internal static string BaseOfficePublipostage_InternalSaveAsWordFile_InitialisationPublipostage => ResourceManager.GetString("BaseOfficePublipostage_InternalSaveAsWordFile_InitialisationPublipostage", resourceCulture);

    internal static string BaseOfficePublipostage_InternalSaveAsWordFile_PrintError_Message => ResourceManager.GetString("BaseOfficePublipostage_InternalSaveAsWordFile_PrintError_Message", resourceCulture);

    internal static string BaseOfficePublipostage_InternalSaveAsWordFile_PrintError_Titel => ResourceManager.GetString("BaseOfficePublipostage_InternalSaveAsWordFile_PrintError_Titel", resourceCulture);

    internal static string BaseOfficePublipostage_InternalSaveAsWordFile_SauvegardeEnCours => ResourceManager.GetString("BaseOfficePublipostage_InternalSaveAsWordFile_SauvegardeEnCours", resourceCulture);

    internal static string BaseWordDocument_Print_InvalidOperationException_DocClosedError => ResourceManager.GetString("BaseWordDocument_Print_InvalidOperationException_DocClosedError", resourceCulture);

    internal static string BaseWordDocument_Print_InvalidOperationException_DocPrinted => ResourceManager.GetString("BaseWordDocument_Print_InvalidOperationException_DocPrinted", resourceCulture);

    internal static string BaseWordDocument_Print_InvalidOperationException_DocWaitingData => ResourceManager.GetString("BaseWordDocument_Print_InvalidOperationException_DocWaitingData", resourceCulture);

    internal static string BaseWordDocument_ProcessResetWrittenData_ResetDenied => ResourceManager.GetString("BaseWordDocument_ProcessResetWrittenData_ResetDenied", resourceCulture);

    internal static string BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocClosedError => ResourceManager.GetString("BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocClosedError", resourceCulture);

    internal static string BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocPrinted => ResourceManager.GetString("BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocPrinted", resourceCulture);

    internal static string BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocWaitingData => ResourceManager.GetString("BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocWaitingData", resourceCulture);

    internal static string BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocClosedError => ResourceManager.GetString("BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocClosedError", resourceCulture);

    internal static string BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocPrinted => ResourceManager.GetString("BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocPrinted", resourceCulture);

    internal static string BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocWaitingData => ResourceManager.GetString("BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocWaitingData", resourceCulture);

    internal static string BaseWordInteropDocument_InternalWriteData_InvalidOperationException_DocClosedError => ResourceManager.GetString("BaseWordInteropDocument_InternalWriteData_InvalidOperationException_DocClosedError", resourceCulture);

    internal static string BaseWordInteropDocument_InternalWriteData_InvalidOperationException_DocPrinted => ResourceManager.GetString("BaseWordInteropDocument_InternalWriteData_InvalidOperationException_DocPrinted", resourceCulture);

    internal static string BaseWordInteropDocument_OnDocumentOpening_FileNotFound => ResourceManager.GetString("BaseWordInteropDocument_OnDocumentOpening_FileNotFound", resourceCulture);

    internal static string BaseWordInteropDocument_OnDocumentOpening_NoFileFoundForModel => ResourceManager.GetString("BaseWordInteropDocument_OnDocumentOpening_NoFileFoundForModel", resourceCulture);

    internal static string BaseWordInteropDocument_OpenDocument_WordAppNotLoaded => ResourceManager.GetString("BaseWordInteropDocument_OpenDocument_WordAppNotLoaded", resourceCulture);

    internal static string BaseWordOpenXmlDocument_OnDocumentOpening_FileNotFound => ResourceManager.GetString("BaseWordOpenXmlDocument_OnDocumentOpening_FileNotFound", resourceCulture);

    internal static string BaseWordOpenXmlDocument_OnDocumentOpening_NoFileFoundForModel => ResourceManager.GetString("BaseWordOpenXmlDocument_OnDocumentOpening_NoFileFoundForModel", resourceCulture);

    #endregion
}
