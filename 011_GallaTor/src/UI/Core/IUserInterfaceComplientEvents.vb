Namespace GallaTor.UI.Core
''' <summary>
''' Expose les événements permettant à un composant enfant de prévenir son parent
''' </summary>
Public Interface IUserInterfaceComplientEvents

#Region "Evénements relevé par la logique métier"
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut changer le curseur en sablier
    ''' par exemple pour parallèliser un traitement
    ''' à la place d'utiliser "Cursor.Current = Cursors.WaitCursor;"
    ''' </summary>
    Event ParentRequireCursorSetHourglass As EventHandler

    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut redonner l'aspect normal au curseur 
    ''' (en pointeur)
    ''' par exemple pour parallèliser un traitement
    ''' à la place d'utiliser "Cursor.Current = Cursors.Default;"
    ''' </summary>
    Event ParentRequireCursorSetDefaut As EventHandler

    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut que son parent
    ''' recompte ses éléments (par exemple pour changer un intitulé)
    ''' </summary>
    Event ParentRequireCompteElements As EventHandler

    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut que son parent
    ''' efface ses informations de statut 
    ''' </summary>
    Event ParentRequireResetAllStatusInfo As EventHandler


    '------------------------------------------------------------
    ' Événement déclanché quand un composant enfant veut changer
    ' le contenu d'une zone de message (barre de statut)
    '------------------------------------------------------------
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut changer
    ''' le contenu d'une zone de message (barre de statut)
    ''' </summary>
    ''' <param name="e">Argument de type <see cref="StatusSetInfoEventArgs"/> contenant des informations</param>
    Event ParentRequireStatusSetInfo As EventHandler(Of StatusSetInfoEventArgs)

    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut effacer
    ''' le contenu d'une zone de message (barre de statut)
    ''' </summary>
    Event ParentRequireStatusClearInfo As EventHandler


    '------------------------------------------------------------
    ' Événement déclanché quand un composant enfant veut demander 
    ' au parent le initialiser le contenu d'une barre de progression
    '-------------------------------------------------------------
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut 
    ''' que le parent initialise le contenu d'une barre de progression
    ''' </summary>
    ''' <param name="e">Argument de type <see cref="ProgressBarInitializeEventArgs"/> contenant des informations</param>
    Event ParentRequireProgressBarInitialize As EventHandler(Of ProgressBarInitializeEventArgs)


    '-----------------------------------
    ' Événement déclanché quand un composant enfant veut 
    ' changer le contenu déja initialisée d'une 
    ' barre de progression
    '-----------------------------------
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant 
    ''' veut changer la valeur d'une barre de progression
    ''' </summary>
    Event ParentRequireProgressBarSetValue As EventHandler(Of ProgressBarSetValueEventArgs)


    '-----------------------------------------------------
    ' Événement déclanché quand un composant enfant veut 
    ' que parent reset sa progressbar (remise à la  valeur par défaut)
    '-----------------------------------------------------
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut 
    ''' que parent reset sa progressbar (remise à la  valeur par défaut)
    ''' </summary>
    Event ParentRequireProgressBarReset As EventHandler
    '-----------------------------------------------------
    ' Événement déclanché quand un composant enfant veut 
    ' utiliser un boite de dialogue de sélection d'imprimante
    '-----------------------------------------------------
    ''' <summary>
    ''' Évènement déclanché quand un composant enfant veut 
    ''' presenter une boite de choix d'imprimante
    ''' </summary>
    ''' <param name="e">Argument de type <see cref="ChoosePrinterEventArgs"/> 
    ''' Contient des informations, docuement à imprimer et un événement handled</param>
    Event ParentRequireChoosePrinterUI As EventHandler(Of ChoosePrinterEventArgs)


    ''' <summary>
    ''' Évènement déclanché quand l'enfant souhaite présenter la boîte de dialogue d'options d'impression et de page
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>Le parent doit afficher une boîte de dialogue avec la méthode ShowDialog</remarks>
    Event ParentRequireChooseOptionsUI As EventHandler(Of ChooseOptionsEventArgs)

    ''' <summary>
    ''' Raised when a child wants its parent to show a print preview of a PrintDocument. As with the
    ''' other dialog requests, the args object is the only channel back to the child: the parent
    ''' reports through Handled, and the child inspects it after raising. A handler that shows a
    ''' preview should set Handled to True so that no other handler opens a second preview.
    ''' </summary>
    Event ParentRequireGdiPrintPreviewUI As EventHandler(Of GdiPrintPreviewEventArgs)

#End Region


End Interface
End Namespace
