namespace GallaTor.Hosting;

/// <summary>
/// Interface de marquage : les classes scellées qui l'implémentent sont enregistrées dans
/// l'injection de dépendances avec une durée de vie Transient (voir RegisterAppServices).
/// </summary>
public interface ITransientAppService
{
}

/// <summary>
/// Interface de marquage : les classes scellées qui l'implémentent sont enregistrées dans
/// l'injection de dépendances avec une durée de vie Scoped (voir RegisterAppServices).
/// </summary>
public interface IScopedAppService
{
}

/// <summary>
/// Interface de marquage : les classes scellées qui l'implémentent sont enregistrées dans
/// l'injection de dépendances avec une durée de vie Singleton (voir RegisterAppServices).
/// </summary>
public interface ISingletonAppService
{
}
