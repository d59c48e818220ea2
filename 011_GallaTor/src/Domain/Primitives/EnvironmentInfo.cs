namespace GallaTor.Domain.Primitives
{
  /// <summary>
  /// Classe pour l’injection de dépendances.
  /// </summary>
  public class EnvironmentInfo : IEnvironmentInfo
  {
    /// <summary>
    /// Both values default to empty so they are never null before configuration sets them.
    /// </summary>
    public string Name { get; set; } = string.Empty;

    public string DisplayName { get; set; } = string.Empty;

    public EnvironmentInfo()
    {

    }
  }
}
