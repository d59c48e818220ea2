Namespace GallaTor.UI.Core
''' <summary>
''' Evènement lié à l'affichage d'un aperçu avant impression
''' </summary>
<DebuggerStepThrough()>
Public NotInheritable Class GdiPrintPreviewEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Indique si l’événement concernant l’affichage d’un aperçu avant impression (qui déclenche les actions nécessaires si l'objet enfant le souhaite) est traité.
    ''' </summary>
    ''' <value>True pour notifier à l’appelant que l’événement est traité par l’objet enfant et notifier au parent qu’il doit ignorer les actions par défaut ; sinon, False (par défaut), pour ajouter le parent à la fin de la chaîne de sources d’événement</value>
    ''' <returns>True si obtenir ; sinon, False (par défaut)</returns>
    ''' <remarks>Des applications personnalisées de l'intervention dans le processus d'affichage de l'aperçu standard ('PrintPreview) doivent positionner cette propriété à True pour éviter d'avoir deux instances qui sont affichées</remarks>
    Public Property Handled As Boolean

    ''' <summary>Obtient la propriété <see cref="Printing.PrintDocument"/> qui sera utilisée pour l'impression</summary>
    Public ReadOnly Property Document As Printing.PrintDocument


    ''' <summary>Instancie un nouvel objet <see cref="GdiPrintPreviewEventArgs"/> avec un document à imprimer <see cref="Printing.PrintDocument"/></summary>
    Public Sub New(ByVal document As Printing.PrintDocument)
        ' The reference is stored, not a copy, so settings the parent changes on the document are
        ' seen by the child. Nothing is rejected here, and Document cannot be replaced afterwards.
        Me._Document = document
    End Sub
End Class

End Namespace
