namespace GallaTor.Office.Interop;

/// <summary>Option d'alignement horizontal</summary>
public enum XlHorizontalTextAlign
{
    /// <summary>Centré</summary>
    Center = -4108,

    /// <summary>Distributed</summary>
    Distributed = -4117,

    /// <summary>Justify</summary>
    Justify = -4130,

    /// <summary>Left</summary>
    Left = -4131,

    /// <summary>Right</summary>
    Right = -4152
}
