namespace GallaTor.Office.Interop;

/// <summary>Alignement vertical du text dans une cellule</summary>
public enum XlVerticalTextAlign
{
    /// <summary>Enumération VerticalCellAlign :Bottom</summary>
    Bottom = -4107,

    /// <summary>Enumération VerticalCellAlign :Center</summary>
    Center = -4108,

    /// <summary>Enumération VerticalCellAlign :Distributed</summary>
    Distributed = -4117,

    /// <summary>Enumération VerticalCellAlign :Justify</summary>
    Justify = -4130,

    /// <summary>Enumération VerticalCellAlign :Top</summary>
    Top = -4160
}
