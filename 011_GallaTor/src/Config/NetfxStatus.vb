Namespace GallaTor.Config
''' <summary>
''' Déclaration du status des versions du .NET Framework 
''' </summary>
Public Enum NetFxStatus
    ''' <summary>
    ''' Aucune version du .NET framework installé
    ''' </summary>
    NotInstalled

    ''' <summary>
    ''' La framework n'a pas de compatibilité ascendante ( ex : 1.1 n'est compatible avec aucune autre version mais est sous 2.0 )
    ''' </summary>
    Installed

    ''' <summary>
    ''' L'application possède une rétro-compatibilité ( La version sous laquelle l'application est compilée supporte les version précédentes, 1.2 à partir de la 2.0 par exemple )
    ''' </summary>
    Compatible

End Enum
End Namespace
