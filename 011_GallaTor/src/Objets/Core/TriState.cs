namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Représentation d'une variable booléenne tri-état (Faux, Vrai, NonDdéfini = Null)
    /// </summary>
    public enum TriState
    {
        NonDefini = -2,
        Vrai = -1,
        Faux = 0,
    }
}
