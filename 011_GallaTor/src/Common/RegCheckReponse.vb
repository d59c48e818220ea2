Namespace GallaTor.Common
''' <summary>Type de réponse de vérification des ajouts de registre Win 32</summary>
Public Enum RegCheckReponse
    ''' <summary>Valeur inconnue (par défaut)</summary>
    Unknown
    ''' <summary>Aucune erreur et valeur déjà présente</summary>
    Ok
    ''' <summary>Valeur non présente mais ajoutée</summary>
    Added
    ''' <summary>Erreur d'ajout ou de vérification</summary>
    Erreur
End Enum
End Namespace
