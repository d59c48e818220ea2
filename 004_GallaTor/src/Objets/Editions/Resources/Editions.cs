namespace GallaTor.Objets.Editions.Resources;

/// <summary>Les textes des éditions Office : ceux de <see cref="CB_Objets_Editions"/>.</summary>
internal sealed class Editions : CB_Objets_Editions
{
}
