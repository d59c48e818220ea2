Namespace GallaTor.Objets.Core
''' <summary>
''' Représente une collection de <typeparamref name="TEntity"/>
''' </summary>
''' <typeparam name="TEntity"></typeparam>
''' <remarks>
''' <example>
''' <code lang="VB.NET">
''' <![CDATA[
'''                Dim eEmployeeCollection As EntityCollection(Of Employee) = EntityCollection(Of Employee).NewInstance()
'''                eEmployeeCollection.Add(New Employee())
'''                eEmployeeCollection(0).Id = 62
'''                eEmployeeCollection.Add(Employee.Load(5))
''' ]]>
''' </code>
''' </example>
''' </remarks>
<Serializable()> _
Public NotInheritable Class EntityCollection(Of TEntity As BaseEntity)
    Inherits BaseEntityCollection(Of TEntity)

    ''' <summary>
    ''' Private so callers go through NewInstance. Unlike DataEntityCollection, there is no
    ''' DataTable overload here.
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
        ' The formatter needs this constructor to deserialize. It can be private because the class
        ' is NotInheritable.
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Serialise l'instance de la logique métier
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Fields added to this class must be written here and restored in the constructor above,
        ' or they are lost on a round trip.
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Créer un nouvel objet <see cref="EntityCollection(Of TEntity)"/>
    ''' </summary>
    ''' <returns>Une nouvelle instance de la classe <see cref="EntityCollection(Of TEntity)"/></returns>
    Public Shared Function NewInstance() As EntityCollection(Of TEntity)
        Return New EntityCollection(Of TEntity)
    End Function

    ''' <summary>
    ''' Créer un nouvel objet <see cref="EntityCollection(Of TEntity)"/> avec les éléments <paramref name="queryResult"/>
    ''' </summary>
    ''' <returns>Une nouvelle instance de <see cref="EntityCollection(Of TEntity)"/> peuplé avec le contenu de <paramref name="queryResult"/></returns>
    ''' <param name="queryResult">Une collection énumérable de <typeparamref name="TEntity"/></param>
    ''' <remarks>
    ''' Le retour de cette méthode peut être affectée directement à une source de données (DataGridView, Combobox...)
    ''' </remarks>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TEntity)) As EntityCollection(Of TEntity)
        Dim iNewInstance As EntityCollection(Of TEntity) = New EntityCollection(Of TEntity)
        ' The collection is filled before being returned, so the result can be bound to a control
        ' directly.
        iNewInstance.InitializeCollection(queryResult)
        Return iNewInstance
    End Function
End Class
End Namespace
