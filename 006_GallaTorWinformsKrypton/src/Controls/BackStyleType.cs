namespace GallaTor.Winforms.Krypton.Controls
{
    /// <summary>
    /// Fond d'un contrôle : celui de la fenêtre ou celui d'un groupe.
    /// </summary>
    public enum BackStyleType
    {
        Form = 0,
        Group = 1
    }
}
