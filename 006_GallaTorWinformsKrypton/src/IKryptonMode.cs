namespace GallaTor.Winforms.Krypton
{
    /// <summary>
    /// Contrôle ou fenêtre qui expose le mode de configuration Krypton partagé.
    /// </summary>
    public interface IKryptonMode
    {
        KryptonConfigurationMode KryptonMode { get; set; }
    }
}
