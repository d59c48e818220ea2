Imports GallaTor.FastSerializer
Imports GallaTor.Data.SqlServer

Namespace GallaTor.Objets.Core.SqlServer
    ''' <summary>
    ''' Objet avec clé primaire de type Int, Identité ou Séquence numérique
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SqlServerUpdatableDataEntity
        Inherits UpdatableDataEntity

        ''' <summary>
        ''' Empêche l'héritage (pour l'instant)
        ''' </summary>
        Protected Sub New()
            ' Base for SQL Server entities with an Int key, identity or sequence, and no update
            ' history. It adds no fields and only routes value conversion to SqlServerWorker;
            ' state, key handling and the binary layout stay in the inherited base.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Empêche l'héritage (pour l'instant)
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' The runtime calls this constructor when it deserializes through ISerializable.
            ' Removing it breaks deserialization of every descendant, and each descendant needs
            ' its own constructor with this signature that chains here.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Remplir l'entité à partir d'un objet DataRow
        ''' </summary>
        Protected Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Remplir l'entité à partir d'un objet DataRow, variante accessible aux entités utilisateurs
        ''' </summary>
        Protected Sub New(dRow As DataRow, rowPosition As Integer, bNoDatastateChangeToPersistant As Boolean)
            ' The flag is passed to the base unchanged; this class does not read it.
            ' SqlServerUpdatableDataEntityAvecHistoMaj has no such overload.
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        ''' <summary>
        ''' Pour Serializable (déclaration nécessaire car implémente ISerializable)
        ''' </summary>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' Overridden only to keep the SecurityCritical marking at this level; the base writes
            ' all values, and the deserialization constructor must stay in step with it.
            MyBase.GetObjectData(info, context)
        End Sub


        ''' <summary>
        ''' Ecriture des membres propres à cette classe et à ses descendantes
        ''' </summary>
        ''' <param name="writer">Ecriture binaire (déjà positionnée)</param>
        ''' <param name="context">Structure donnée par GetObjectData, passée à toutes les copies binaires imbriquées</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            ' Pas de traitement spécifique
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

        ''' <summary>
        ''' Lecture des membres propres à cette classe et à ses descendantes
        ''' </summary>
        ''' <param name="reader">Lecture binaire (déjà positionnée), propriété BaseStream pour Seek</param>
        ''' <param name="context">Structure transmise à toutes les copies binaires imbriquées</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            ' Pas de traitement spécifique
            MyBase.InternalDeserializeOwnedData(reader, context)
        End Sub

        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As String) As Object
            ' Every FillParameter overload is sealed, so descendants cannot change how their
            ' values reach the database. The Azure classes route the same calls to
            ' SqlServerAzureWorker, so moving a descendant between the two bases changes its
            ' parameter conversion.
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Boolean) As Object
            ' Each overload forwards to the SqlServerWorker overload with the same parameter type;
            ' a new value type needs an overload both here and in the worker.
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Byte) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Integer) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Long) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Single) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Double) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Decimal) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As DateTime) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

    End Class

    ''' <summary>
    ''' Objet avec historisation de la société/date/heure de dernière mise à jour,
    '''   avec clé primaire de type Int, Identité ou Séquence numérique
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SqlServerUpdatableDataEntityAvecHistoMaj
        Inherits UpdatableDataEntityAvecHistoMaj

        ''' <summary>
        ''' Empêche l'héritage (pour l'instant)
        ''' </summary>
        Protected Sub New()
            ' Entity base for tables that keep the company, date and time of the last update. It
            ' routes value conversion to SqlServerWorker exactly as SqlServerUpdatableDataEntity
            ' does.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Empêche l'héritage (pour l'instant)
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' This is the same deserialization contract: descendants must chain their own (info,
            ' context) constructor to this one.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Remplir l'entité à partir d'un objet DataRow
        ''' </summary>
        Protected Sub New(dRow As DataRow, rowPosition As Integer)
            ' This variant has no overload taking bNoDatastateChangeToPersistant, so descendants
            ' always get the base handling of the data state after a load from a row.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Pour Serializable (déclaration nécessaire car implémente ISerializable)
        ''' </summary>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' The base writes everything; this override only carries the SecurityCritical marking.
            MyBase.GetObjectData(info, context)
        End Sub


        ''' <summary>
        ''' Ecriture des membres propres à cette classe et à ses descendantes
        ''' </summary>
        ''' <param name="writer">Ecriture binaire (déjà positionnée)</param>
        ''' <param name="context">Structure donnée par GetObjectData, passée à toutes les copies binaires imbriquées</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            ' Pas de traitement spécifique
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

        ''' <summary>
        ''' Lecture des membres propres à cette classe et à ses descendantes
        ''' </summary>
        ''' <param name="reader">Lecture binaire (déjà positionnée), propriété BaseStream pour Seek</param>
        ''' <param name="context">Structure transmise à toutes les copies binaires imbriquées</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            ' Pas de traitement spécifique
            MyBase.InternalDeserializeOwnedData(reader, context)
        End Sub

        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As String) As Object
            ' Keep this overload list identical to the one in SqlServerUpdatableDataEntity so both
            ' entity kinds convert values the same way.
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Boolean) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Byte) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Integer) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Long) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Single) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Double) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As Decimal) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
        ''' <summary>
        ''' Préparation pour écriture dans base
        ''' </summary>
        ''' <remarks>Différent de AsValue car conserve le bon type de donnée</remarks>
        Protected NotOverridable Overrides Function FillParameter(valeur As DateTime) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

    End Class

End Namespace
