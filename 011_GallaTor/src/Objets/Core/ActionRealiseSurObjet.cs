namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Enumration des actions possibles réalisées sur un objet
    /// </summary>
    public enum ActionRealiseSurObjet
    {
        NonDefini = 0,
        Ajout = 1,
        Modification = 2,
        Suppression = 3,
        Annulation = 4,
        Aucune = 5,
        MiseAJourProcedure = 6
    }
}
