Imports GallaTor.Common
Namespace GallaTor.UI.Core
''' <summary>
''' Implémente <see cref="IUserInterfaceComplientEvents"/> pour permetre à une classe enfant de prévenir le parent.
''' </summary>
''' <remarks>
''' Utilisé principalement quand une classe enfant n'a pas de forme graphique associée.
''' Cette classe de base fait partie du "plugin" permettant à la classe enfant de prévenir le parent du succès ou de 
''' l'échec d'une opération longue, d'un changement de statut, de la nécessité de changer les affichage (avec le changement du pointeur pour un sablier par exemple)
''' </remarks>
<DebuggerStepThrough()>
Public MustInherit Class UIComplientObject
    Implements IUserInterfaceComplientEvents

#Region "Evénements relevé par la logique métier"
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut changer le curseur en sablier
    ''' par exemple pour parallèliser un traitement
    ''' à la place d'utiliser "Cursor.Current = Cursors.WaitCursor;"
    ''' </summary>
    Public Event ParentRequireCursorSetHourglass As EventHandler Implements IUserInterfaceComplientEvents.ParentRequireCursorSetHourglass
    ''' <summary>
    ''' Events are raised synchronously on the calling thread, and RaiseEvent does nothing when no
    ''' parent has subscribed. A child working on a background thread therefore runs the parent's
    ''' handler on that thread, so a form handler must marshal to its UI thread itself.
    ''' </summary>
    Protected Overridable Sub OnParentRequireCursorSetHourglass(ByVal e As EventArgs)
        RaiseEvent ParentRequireCursorSetHourglass(Me, e)
    End Sub


    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut redonner l'aspect normal au curseur 
    ''' (en pointeur)
    ''' par exemple pour parallèliser un traitement
    ''' à la place d'utiliser "Cursor.Current = Cursors.Default;"
    ''' </summary>
    Public Event ParentRequireCursorSetDefaut As EventHandler Implements IUserInterfaceComplientEvents.ParentRequireCursorSetDefaut
    ''' <summary>
    ''' An override of any of these On methods must call the base method, otherwise subscribers
    ''' never receive the event.
    ''' </summary>
    Protected Overridable Sub OnParentRequireCursorSetDefaut(ByVal e As EventArgs)
        RaiseEvent ParentRequireCursorSetDefaut(Me, e)
    End Sub

    '------------------------------------------------------------
    ' Événement déclanché quand un composant enfant veut que son parent
    ' recompte ses éléments (par exemple pour changer un intitulé)
    '------------------------------------------------------------
    Public Event ParentRequireCompteElements As EventHandler Implements IUserInterfaceComplientEvents.ParentRequireCompteElements
    Protected Overridable Sub OnParentRequireCompteElements(ByVal e As EventArgs)
        RaiseEvent ParentRequireCompteElements(Me, e)
    End Sub


    '---------------------------------------------------------------
    ' Événement déclanché avec un composant enfant tque son parent aie à 
    ' effacer ses informations de statut tel que "Accès réseau impossible"
    '---------------------------------------------------------------
    Public Event ParentRequireResetAllStatusInfo As EventHandler Implements IUserInterfaceComplientEvents.ParentRequireResetAllStatusInfo
    Protected Overridable Sub OnParentRequireResetAllStatusInfo(ByVal e As EventArgs)
        RaiseEvent ParentRequireResetAllStatusInfo(Me, e)
    End Sub


    '------------------------------------------------------------
    ' Événement déclanché quand un composant enfant veut changer
    ' le contenu d'une zone de message (barre de statut)
    ' auquel cas ils appelleront "ParentStatusSetInfo(Valeur)"
    '------------------------------------------------------------
    Public Event ParentRequireStatusSetInfo As EventHandler(Of StatusSetInfoEventArgs) Implements IUserInterfaceComplientEvents.ParentRequireStatusSetInfo
    ''' <summary>
    ''' The same StatusSetInfoEventArgs instance reaches every handler in subscription order. An
    ''' exception thrown by a handler returns to the child that raised the event.
    ''' </summary>
    Protected Overridable Sub OnParentRequireStatusSetInfo(ByVal e As StatusSetInfoEventArgs)
        RaiseEvent ParentRequireStatusSetInfo(Me, e)
    End Sub

    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut effacer
    ''' le contenu d'une zone de message (barre de statut)
    ''' </summary>
    Public Event ParentRequireStatusClearInfo As EventHandler Implements IUserInterfaceComplientEvents.ParentRequireStatusClearInfo
    Protected Overridable Sub OnParentRequireStatusClearInfo(ByVal e As EventArgs)
        RaiseEvent ParentRequireStatusClearInfo(Me, e)
    End Sub

    '------------------------------------------------------------
    ' Événement déclanché quand un composant enfant veut demander 
    ' au parent le initialiser le contenu d'une barre de progression
    '-------------------------------------------------------------
    Public Event ParentRequireProgressBarInitialize As EventHandler(Of ProgressBarInitializeEventArgs) Implements IUserInterfaceComplientEvents.ParentRequireProgressBarInitialize
    Protected Overridable Sub OnParentRequireProgressBarInitialize(ByVal e As ProgressBarInitializeEventArgs)
        RaiseEvent ParentRequireProgressBarInitialize(Me, e)
    End Sub

    '-----------------------------------
    ' Événement déclanché quand un composant enfant veut 
    ' changer le contenu déja initialisée d'une 
    ' barre de progression
    '-----------------------------------
    Public Event ParentRequireProgressBarSetValue As EventHandler(Of ProgressBarSetValueEventArgs) Implements IUserInterfaceComplientEvents.ParentRequireProgressBarSetValue
    Protected Overridable Sub OnParentRequireProgressBarSetValue(ByVal e As ProgressBarSetValueEventArgs)
        RaiseEvent ParentRequireProgressBarSetValue(Me, e)
    End Sub

    '-----------------------------------------------------
    ' Événement déclanché quand un composant enfant veut 
    ' que parent reset sa progressbar (remise à la  valeur par défaut)
    '-----------------------------------------------------
    Public Event ParentRequireProgressBarReset As EventHandler Implements IUserInterfaceComplientEvents.ParentRequireProgressBarReset
    Protected Overridable Sub OnParentRequireProgressBarReset(ByVal e As EventArgs)
        RaiseEvent ParentRequireProgressBarReset(Me, e)
    End Sub

    '-----------------------------------------------------
    ' Événement déclanché quand un composant enfant veut 
    ' que le parent presente une boite de dialogue de sélection d'imprimante
    ' Quand handled est le seul élément qui soit transmis par l'enfant, le parent doit le lever à True
    '-----------------------------------------------------
    Public Event ParentRequireChoosePrinterUI As EventHandler(Of ChoosePrinterEventArgs) Implements IUserInterfaceComplientEvents.ParentRequireChoosePrinterUI
    ''' <summary>
    ''' The args object is shared with the caller, so a Handled value set by the parent is visible
    ''' to the child once this returns.
    ''' </summary>
    Protected Overridable Sub OnParentRequireChoosePrinterUI(ByVal e As ChoosePrinterEventArgs)
        RaiseEvent ParentRequireChoosePrinterUI(Me, e)
    End Sub


    Public Event ParentRequireChooseOptionsUI As EventHandler(Of ChooseOptionsEventArgs) Implements IUserInterfaceComplientEvents.ParentRequireChooseOptionsUI
    Protected Overridable Sub OnParentRequireChooseOptionsUI(ByVal e As ChooseOptionsEventArgs)
        RaiseEvent ParentRequireChooseOptionsUI(Me, e)
    End Sub

    ''' <summary>
    ''' Raised through ParentGdiPrintPreviewUI; the args carry the document to preview and a Handled
    ''' flag.
    ''' </summary>
    Public Event ParentRequireGdiPrintPreviewUI As EventHandler(Of GdiPrintPreviewEventArgs) Implements IUserInterfaceComplientEvents.ParentRequireGdiPrintPreviewUI

    ''' <summary>
    ''' A handler that shows its own preview sets Handled to True so that later handlers skip theirs
    ''' and only one preview window opens.
    ''' </summary>
    Protected Overridable Sub OnParentRequireGdiPrintPreviewUI(ByVal e As GdiPrintPreviewEventArgs)
        RaiseEvent ParentRequireGdiPrintPreviewUI(Me, e)
    End Sub

#End Region

#Region "Accès aux fonctionalités parents"

    ''' <summary>
    ''' Cette methode permet de prévenir le parent qu'il doit recompter ses éléments
    ''' </summary>
    Protected Sub ParentCompteElements()
        ' EventArgs.Empty is a shared instance, so these parameterless requests allocate nothing.
        Me.OnParentRequireCompteElements(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Redonne l'aspect normal au curseur à la place d'utiliser "Cursor.Current = Cursors.Default"
    ''' </summary>
    Protected Sub ParentCursorSetDefaut()
        Me.OnParentRequireCursorSetDefaut(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Active le curseur en sablier à la place d'utiliser "Cursor.Current = Cursors.WaitCursor"
    ''' </summary>
    Protected Sub ParentCursorSetHourglass()
        Me.OnParentRequireCursorSetHourglass(EventArgs.Empty)
    End Sub

    '--------------------------------------------------------- 
    ' Initialise et dimensionne une barre de progression
    '---------------------------------------------------------
    Protected Sub ParentProgressBarInitialize(ByVal iMaximum As Integer)
        ' The maximum is passed as given; no range check happens here. Call this before
        ' ParentProgressBarSetValue so the parent's bar is already initialised.
        Me.OnParentRequireProgressBarInitialize(New ProgressBarInitializeEventArgs(iMaximum))
    End Sub

    '--------------------------------------------------------- 
    ' Remet la barre de progression à zéro
    '--------------------------------------------------------- 
    Protected Sub ParentProgressBarReset()
        Me.OnParentRequireProgressBarReset(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Sets the position of a bar already sized by ParentProgressBarInitialize. The value is not
    ''' checked against that maximum here.
    ''' </summary>
    Protected Sub ParentProgressBarSetValue(ByVal iValeur As Integer)
        Me.OnParentRequireProgressBarSetValue(New ProgressBarSetValueEventArgs(iValeur))
    End Sub

    '-----------------------------------------------------
    ' Efface l'ensemble des informations de statuts 
    ' et met les zones (icones) à zéro 
    '-----------------------------------------------------
    Protected Sub ParentResetAllStatusInfo()
        Me.OnParentRequireResetAllStatusInfo(EventArgs.Empty)
    End Sub

    '-----------------------------------------------------
    ' Effece les informations de statuts
    '-----------------------------------------------------  
    Protected Sub ParentStatusClearInfo()
        Me.OnParentRequireStatusClearInfo(EventArgs.Empty)
    End Sub

    '-----------------------------------------------------
    ' Change les informations de statuts
    '-----------------------------------------------------
    Protected Sub ParentStatusSetInfo(ByVal eImage As FormIcons, ByVal sMessage As String)
        ' Array.Empty returns a cached zero-length array, so each call avoids an allocation and
        ' handlers get an empty array instead of Nothing. This overload leaves bDoEvents to the
        ' args' own constructor.
        Me.OnParentRequireStatusSetInfo(New StatusSetInfoEventArgs(eImage, sMessage, Array.Empty(Of Object)()))
    End Sub

    '-----------------------------------------------------
    ' Change les informations de statuts avec le paramètre bDoEvents
    '-----------------------------------------------------
    Protected Sub ParentStatusSetInfo(ByVal eImage As FormIcons, ByVal sMessage As String, ByVal bDoEvents As Boolean)
        ' Same request as the two-argument overload, but the caller decides bDoEvents.
        Me.OnParentRequireStatusSetInfo(New StatusSetInfoEventArgs(eImage, sMessage, bDoEvents, Array.Empty(Of Object)()))
    End Sub


    '-----------------------------------------------------
    ' Affiche la boite de dialogue de choix d'imprimante 
    '-----------------------------------------------------
    Protected Sub ParentChoosePrinterUI(ByVal e As ChoosePrinterEventArgs)
        ' The caller's args instance is forwarded as is, so after this call the child reads
        ' Handled and any choice the parent wrote into it.
        Me.OnParentRequireChoosePrinterUI(e)
    End Sub

    '-----------------------------------------------------
    ' Affiche la boite de dialogue de choix d'options d'impression 
    '-----------------------------------------------------
    Protected Sub ParentChooseOptionsUI(ByVal e As ChooseOptionsEventArgs)
        ' The interface requires the parent to use ShowDialog, so with a compliant parent this
        ' call returns only after the dialog closes, with the results in e.
        Me.OnParentRequireChooseOptionsUI(e)
    End Sub


    '-----------------------------------------------------
    ' Affiche la boite de d'apercu avant impression
    '-----------------------------------------------------
    Protected Sub ParentGdiPrintPreviewUI(ByVal e As GdiPrintPreviewEventArgs)
        ' As with the printer dialog, e comes back to the caller with Handled as the parent left
        ' it.
        Me.OnParentRequireGdiPrintPreviewUI(e)
    End Sub

#End Region

End Class
End Namespace
