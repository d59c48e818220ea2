/*
 * Contract giving a right type's code and its label.
 */
namespace GallaTor.Objets.Security
{
    public interface IUtilisationDroit
    {
        string CodeTypeDroit { get; }

        string LibelleTypeDroit { get; }
    }
}
