Namespace GallaTor.Common
''' <summary>Types de commandes d'ajouts de registre Win 32 par défaut</summary>
Public Enum RegGetDefaultType
    ''' <summary>Type inconnu (par défaut)</summary>
    Unknown
    ''' <summary>Type de chaine (Chaine de restultat du programme)</summary>
    SZ
    ''' <summary>Type de chaine de date</summary>
    DateSZ
    ''' <summary>Type de chaine numérique</summary>
    NumSZ
    ''' <summary>Type de numérique</summary>
    Num
End Enum
End Namespace
