/*
 * Contract for an assigned right: right type and application identifiers, plus settable flags for
 * access, viewing, execution, add, modify and delete.
 */
namespace GallaTor.Objets.Security
{
    public interface IDroitAffecte
    {
        string TypeDroitUniqueId { get; }

        string CodeTypeDroit { get; }

        int CodeApplication { get; }
        

        //Proprietes
        bool Acces { get; set; }

        bool Visualisation { get; set; }

        bool Execution { get; set; }

        bool Ajout { get; set; }

        bool Modification { get; set; }

        bool Suppression { get; set; }
    }
}
