namespace GallaTor.Office.Interop;

/// <summary>Alignement du texte d'un paragraphe</summary>
public enum TextAlign
{
    /// <summary>Aligné à gauche</summary>
    Left = 0,

    /// <summary>Centré</summary>
    Center = 1,

    /// <summary>Aligné à droite</summary>
    Right = 2,

    /// <summary>Justifier</summary>
    Justify = 3
}
