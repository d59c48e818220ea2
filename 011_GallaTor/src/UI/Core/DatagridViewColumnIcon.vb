Namespace GallaTor.UI.Core
''' <summary>
''' Type à associer à un DatagridViewColumn pour qu'il puisse 
''' afficher une des icone de la collection Images assignée au DataGridview 
''' </summary>
Public Enum DatagridViewColumnIcon
    ''' <summary>
    ''' Pas d'icone dans la colonne
    ''' </summary>
    NoIcon

    ''' <summary>
    ''' Colonne avec une indication de réussite (crochet vert)
    ''' </summary>
    Ok
    ''' <summary>
    ''' Colonne avec une indication d'avertissement (!{point d'exclamation} jaune)
    ''' </summary>
    Warning

End Enum
End Namespace
