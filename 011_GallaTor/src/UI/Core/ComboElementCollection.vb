' A collection of ComboElement whose Add overloads build each element from an id, a label and an
' optional tag, so callers never construct it themselves.
Namespace GallaTor.UI.Core
    Public NotInheritable Class ComboElementCollection
        Inherits ObjectModel.Collection(Of ComboElement)

        Public Overloads Sub Add(sId As String, sLibelle As String)
            MyBase.Add(New ComboElement(sId, sLibelle))
        End Sub

        Public Overloads Sub Add(sId As String, sLibelle As String, tag As Object)
            MyBase.Add(New ComboElement(sId, sLibelle, tag))
        End Sub

    End Class
End Namespace
