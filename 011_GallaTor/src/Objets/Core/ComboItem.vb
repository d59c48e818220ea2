' Pairs an identifier with a description for a two-column drop-down list, both fixed at
' construction since neither property has a setter. ComboItemCollection keeps these pairs in
' insertion order, and its Add overload builds each pair from the two values. DebuggerStepThrough
' on both classes makes the debugger step over their code.
Imports System.Collections.ObjectModel

Namespace GallaTor.Objets.Core
    ''' <summary>
    ''' Elément de liste déroulante à 2 colonnes
    ''' </summary>
    <Diagnostics.DebuggerStepThrough()>
    Public NotInheritable Class ComboItem(Of TIdentifiant, TDescription)

#Region "Variables locales"

        ''' <summary>
        ''' Hidden from the debugger's variable windows, so the pair shows only through Id and
        ''' Description.
        ''' </summary>
        <Diagnostics.DebuggerBrowsable(Diagnostics.DebuggerBrowsableState.Never)>
        Private _Id As TIdentifiant
        <Diagnostics.DebuggerBrowsable(Diagnostics.DebuggerBrowsableState.Never)>
        Private _Description As TDescription

#End Region

#Region "Initialisation de l'instance"

        ''' <summary>
        ''' Values are stored as given with no check, so Nothing is kept for reference types.
        ''' </summary>
        Public Sub New(ByVal id As TIdentifiant, ByVal description As TDescription)
            MyBase.New()

            _Id = id
            _Description = description
        End Sub

#End Region

#Region "Accesseurs en lecture et écriture"

        Public ReadOnly Property Id As TIdentifiant
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property Description As TDescription
            Get
                Return _Description
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Collection d'éléments de liste déroulante à 2 colonnes
    ''' </summary>
    <Diagnostics.DebuggerStepThrough()>
    Public NotInheritable Class ComboItemCollection(Of TIdentifiant, TDescription)

        Inherits Collection(Of ComboItem(Of TIdentifiant, TDescription))

#Region "Initialisation de l'instance"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Wraps the two values in a new ComboItem appended at the end; the inherited Collection
        ''' accepts duplicate ids, so uniqueness is not enforced.
        ''' </summary>
        Public Sub Add(ByVal id As TIdentifiant, ByVal description As TDescription)
            MyBase.Add(New ComboItem(Of TIdentifiant, TDescription)(id, description))
        End Sub

#End Region

    End Class

End Namespace
