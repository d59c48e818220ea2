namespace GallaTor.Hosting;

/// <summary>
/// Interface de marquage des classes de paramètres d'application mappées depuis une section de la
/// configuration (voir MapSettings).
/// </summary>
public interface IApplicationSettings
{
}
