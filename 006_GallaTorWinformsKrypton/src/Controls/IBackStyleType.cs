namespace GallaTor.Winforms.Krypton.Controls
{
    /// <summary>
    /// Contrôle dont le fond suit un BackStyleType, transmis par son parent.
    /// </summary>
    public interface IBackStyleType
    {
        BackStyleType BackStyleType { get; set; }
    }
}
