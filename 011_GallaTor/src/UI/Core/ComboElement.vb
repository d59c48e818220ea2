Namespace GallaTor.UI.Core
    ''' <summary>
    ''' Classe permettant de créer un objet 
    ''' à ajouter à un combo box avec gestion de l'id
    ''' </summary>
    <DebuggerStepThrough()>
    Public NotInheritable Class ComboElement

        'Identifiant de l'ojet
        Public ReadOnly Property Id As String

        'Libellé à aficher
        Public Property Libelle As String

        ''' <summary>
        ''' Free slot for caller data. It stays Nothing unless the three-argument constructor is
        ''' used.
        ''' </summary>
        Public Property Tag As Object

        'Constructeur par défaut : Id et libellé en paramètre
        Public Sub New(sId As String, sLibelle As String)
            ' Id is fixed at construction; only Libelle and Tag can change afterwards.
            Me.Id = sId
            Me.Libelle = sLibelle
            Me.Tag = Nothing
        End Sub

        Public Sub New(sId As String, sLibelle As String, tag As Object)
            Me.Id = sId
            Me.Libelle = sLibelle
            Me.Tag = tag
        End Sub

    End Class
End Namespace
