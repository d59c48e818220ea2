namespace GallaTor.Winforms.Krypton
{
    /// <summary>
    /// Modes de configuration de Krypton appliqués par KryptonConfigurationManager.
    /// </summary>
    public enum KryptonConfigurationMode
    {
        KryptonDefaultMode = 0,
        ProfessionalSystem,
        ProfessionalOffice2003,
        Office2007Blue,
        Office2007Black,
        Office2007Silver,
        Office2010Blue,
        Office2010Black,
        Office2010Silver,
        SparkleBlue,
        SparkleOrange,
        SparklePurple
    }
}
