namespace GallaTor.Domain.Entities
{
    /// <summary>
    /// Interface de marquage d'une entité du domaine.
    /// </summary>
    public interface IEntity
    {
    }

    /// <summary>
    /// Interface de marquage d'une clé d'identification d'entité du domaine.
    /// </summary>
    public interface IEntityKey
    {
    }
}
