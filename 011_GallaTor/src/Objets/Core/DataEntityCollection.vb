Namespace GallaTor.Objets.Core
''' <summary>
''' Représente une collection de <typeparamref name="TEntity"/>  et permet de mettre à jour une source de données
''' </summary>
''' <typeparam name="TEntity"></typeparam>
''' <remarks>
''' <example>
''' <code lang="VB.NET">
''' <![CDATA[
'''                Dim dEmployeeCollection As DataEntityCollection(Of DataEmployee) = DataEntityCollection(Of DataEmployee).NewInstance()
'''                dEmployeeCollection.Add(DataEmployee.Load(5))
'''                dEmployeeCollection.Add(DataEmployee.Load(12))
'''                dEmployeeCollection.UpdateDataBase()
''' ]]>
''' </code>
''' </example>
''' </remarks>
<Serializable()> _
Public NotInheritable Class DataEntityCollection(Of TEntity As DataEntity)
    Inherits BaseDataEntityCollection(Of TEntity)

    ''' <summary>
    ''' Private so instances come only from the NewInstance factories; with NotInheritable, no other
    ''' class can create or derive one.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Utilisé pour la désérialization
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        ' The formatter finds this constructor by its signature during deserialization. It can
        ' stay private because the class cannot be inherited, but removing it breaks
        ' deserialization.
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Serialise l'instance de la logique métier
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Only the base state is written. Any field added to this class must be written here and
        ' read back in the deserialization constructor, or it is lost on a round trip.
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    '''     Créer un nouvel objet <see cref="DataEntityCollection(Of TEntity)"/>
    ''' </summary>
    ''' <returns>Une nouvelle instance de la classe <see cref="DataEntityCollection(Of TEntity)"/></returns>
    Public Shared Function NewInstance() As DataEntityCollection(Of TEntity)
        Return New DataEntityCollection(Of TEntity)
    End Function

    ''' <summary>
    '''     Créer un nouvel objet <see cref="DataEntityCollection(Of TEntity)"/> avec les éléments <paramref name="queryResult"/>
    ''' </summary>
    ''' <returns>Une nouvelle instance de <see cref="DataEntityCollection(Of TEntity)"/> peuplé avec le contenu de <paramref name="queryResult"/></returns>
    ''' <param name="queryResult">Une collection énumérable de <typeparamref name="TEntity"/></param>
    ''' <remarks>
    '''      Le retour de cette méthode peut être affectée directement à une source de données (DataGridView, Combobox...)
    ''' </remarks>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TEntity)) As DataEntityCollection(Of TEntity)
        Dim iNewInstance As New DataEntityCollection(Of TEntity)
        ' The collection is filled before the reference is returned, so a control bound to the
        ' result sees every item at once.
        iNewInstance.InitializeCollection(queryResult)
        Return iNewInstance
    End Function

    ''' <summary>
    '''     Créer un nouvel objet <see cref="DataEntityCollection(Of TEntity)"/> avec les éléments contenu dans <paramref name="dTable"/>
    ''' </summary>
    ''' <returns>Une nouvelle instance de <see cref="DataEntityCollection(Of TEntity)"/> peuplé avec le contenu de <paramref name="dTable"/></returns>
    ''' <remarks>
    '''      Le retour de cette méthode peut être affectée directement à une source de données (DataGridView, Combobox...)
    ''' </remarks>
    Public Shared Function NewInstance(ByVal dTable As DataTable) As DataEntityCollection(Of TEntity)

        Dim iNewInstance As New DataEntityCollection(Of TEntity)
        ' Same as the enumerable overload, except that the table is handed to the base class,
        ' which fills the collection.
        iNewInstance.InitializeCollection(dTable)
        Return iNewInstance
    End Function

End Class
End Namespace
