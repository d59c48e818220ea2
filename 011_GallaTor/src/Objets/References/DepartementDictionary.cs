/*
 * Keeps one shared, lazily created lookup from each listed Departement value to its display label.
 * The private constructor fills every entry, and NewDictonary is the only way to reach the
 * instance. It creates the instance on first use under a lock and returns that same object
 * afterwards. Because the instance is an ordinary mutable Dictionary, every caller sees the same
 * contents, including any change another caller makes.
 */
namespace GallaTor.Objets.References;

/// <summary>
/// Inheriting from Dictionary gives callers the usual lookups. The indexer throws
/// KeyNotFoundException for a Departement value with no entry here, while TryGetValue returns
/// false.
/// </summary>
internal sealed class DepartementDictionary : Dictionary<Departement, string>
{
    /// <summary>
    /// Dedicated lock target, kept private so outside code cannot take the same lock.
    /// </summary>
    private static readonly object s_SyncLock = new();
    /// <summary>
    /// Null until the first successful read of NewDictonary; afterwards it holds the single
    /// instance, which is never replaced.
    /// </summary>
    private static DepartementDictionary? s_Instance;

    /// <summary>
    /// Dictionary.Add throws ArgumentException on a repeated key, so listing a Departement value
    /// twice makes construction fail. That exception surfaces from the first read of NewDictonary,
    /// s_Instance stays null, and the next read tries again.
    /// </summary>
    private DepartementDictionary()
    {
        // The undefined value has its own bracketed label, so looking it up returns text instead
        // of throwing.
        this.Add(Departement.NonDefini, "[Non défini]");
        this.Add(Departement.Ain, "Ain");
        this.Add(Departement.Aisne, "Aisne");
        this.Add(Departement.Allier, "Allier");
        this.Add(Departement.AlpesHautesProvence, "Alpes de Hautes-Provence");
        this.Add(Departement.HautesAlpes, "Hautes-Alpes");
        this.Add(Departement.AlpesMaritimes, "Alpes-Maritimes");
        this.Add(Departement.Ardeche, "Ardèche");
        this.Add(Departement.Ardennes, "Ardennes");
        this.Add(Departement.Ariege, "Ariège");
        this.Add(Departement.Aube, "Aube");
        this.Add(Departement.Aude, "Aude");
        this.Add(Departement.Aveyron, "Aveyron");
        this.Add(Departement.BouchesDuRhone, "Bouches-du-Rhone");
        this.Add(Departement.Calvados, "Calvados");
        this.Add(Departement.Cantal, "Cantal");
        this.Add(Departement.Charente, "Charente");
        this.Add(Departement.CharenteMaritime, "Charente-Maritime");
        this.Add(Departement.Cher, "Cher");
        this.Add(Departement.Correze, "Corrèze");
        this.Add(Departement.CorseDuSud, "Corse-du-Sud");
        this.Add(Departement.HauteCorse, "Haute-Corse");
        this.Add(Departement.CoteDor, "Côte d'Or");
        this.Add(Departement.CotesDarmor, "Côtes d'Armor");
        this.Add(Departement.Creuse, "Creuse");
        this.Add(Departement.Dordogne, "Dordogne");
        this.Add(Departement.Doubs, "Doubs");
        this.Add(Departement.Drome, "Drôme");
        this.Add(Departement.Eure, "Eure");
        this.Add(Departement.EureEtLoir, "Eure-et-Loir");
        this.Add(Departement.Finistere, "Finistère");
        this.Add(Departement.Gard, "Gard");
        this.Add(Departement.HauteGaronne, "Haute-Garonne");
        this.Add(Departement.Gers, "Gers");
        this.Add(Departement.Gironde, "Gironde");
        this.Add(Departement.Herault, "Hérault");
        this.Add(Departement.IlleEtVilaine, "Ille-et-Vilaine");
        this.Add(Departement.Indre, "Indre");
        this.Add(Departement.IndreEtLoire, "Indre-et-Loire");
        this.Add(Departement.Isere, "Isère");
        this.Add(Departement.Jura, "Jura");
        this.Add(Departement.Landes, "Landes");
        this.Add(Departement.LoirEtCher, "Loir-et-Cher");
        this.Add(Departement.Loire, "Loire");
        this.Add(Departement.HauteLoire, "Haute-Loire");
        this.Add(Departement.LoireAtlantique, "Loire-Atlantique");
        this.Add(Departement.Loiret, "Loiret");
        this.Add(Departement.Lot, "Lot");
        this.Add(Departement.LotEtGaronne, "Lot-et-Garonne");
        this.Add(Departement.Lozere, "Lozère");
        this.Add(Departement.MaineEtLoire, "Maine-et-Loire");
        this.Add(Departement.Manche, "Manche");
        this.Add(Departement.Marne, "Marne");
        this.Add(Departement.HauteMarne, "Haute-Marne");
        this.Add(Departement.Mayenne, "Mayenne");
        this.Add(Departement.MeurtheEtMoselle, "Meurthe-et-Moselle");
        this.Add(Departement.Meuse, "Meuse");
        this.Add(Departement.Morbihan, "Morbihan");
        this.Add(Departement.Moselle, "Moselle");
        this.Add(Departement.Nievre, "Nièvre");
        this.Add(Departement.Nord, "Nord");
        this.Add(Departement.Oise, "Oise");
        this.Add(Departement.Orne, "Orne");
        this.Add(Departement.PasDeCalais, "Pas de Calais");
        this.Add(Departement.PuyDeDome, "Puy de Dôme");
        this.Add(Departement.PyreneesAtlantiques, "Pyrénées-Atlantiques");
        this.Add(Departement.HautesPyrenees, "Hautes-Pyrénées");
        this.Add(Departement.PyreneesOrientales, "Pyrénées-Orientales");
        this.Add(Departement.BasRhin, "Bas-Rhin");
        this.Add(Departement.HautRhin, "Haut-Rhin");
        this.Add(Departement.Rhone, "Rhône");
        this.Add(Departement.HauteSaone, "Haute-Saône");
        this.Add(Departement.SaoneEtLoire, "Saône-et-Loire");
        this.Add(Departement.Sarthe, "Sarthe");
        this.Add(Departement.Savoie, "Savoie");
        this.Add(Departement.HauteSavoie, "Haute-Savoie");
        this.Add(Departement.Paris, "Paris");
        this.Add(Departement.SeineMaritime, "Seine-Maritime");
        this.Add(Departement.SeineEtMarne, "Seine-et-Marne");
        this.Add(Departement.Yvelines, "Yvelines");
        this.Add(Departement.DeuxSevres, "Deux-Sèvres");
        this.Add(Departement.Somme, "Somme");
        this.Add(Departement.Tarn, "Tarn");
        this.Add(Departement.TarnEtGaronne, "Tarn-et-Garonne");
        this.Add(Departement.Var, "Var");
        this.Add(Departement.Vaucluse, "Vaucluse");
        this.Add(Departement.Vendee, "Vendée");
        this.Add(Departement.Vienne, "Vienne");
        this.Add(Departement.HauteVienne, "Haute-Vienne");
        this.Add(Departement.Vosges, "Vosges");
        this.Add(Departement.Yonne, "Yonne");
        this.Add(Departement.TerritoireDeBelfort, "Territoire de Belfort");
        this.Add(Departement.Essonne, "Essonne");
        this.Add(Departement.HautsDeSeine, "Hauts de Seine");
        this.Add(Departement.SeineSaintDenis, "Seine-Saint-Denis");
        this.Add(Departement.ValDeMarne, "Val de Marne");
        this.Add(Departement.ValDoise, "Val d'Oise");
        this.Add(Departement.Guadeloupe, "Guadeloupe");
        this.Add(Departement.Martinique, "Martinique");
        this.Add(Departement.Guyane, "Guyane");
        this.Add(Departement.Reunion, "Réunion");
        this.Add(Departement.Mayotte, "Mayotte");
        // Besides single departments, the same enum also carries an all-departments entry, region
        // entries and an all-regions entry, each with its own label.
        this.Add(Departement.ToutDepartement, "Tous départements");
        this.Add(Departement.RegionAlsace, "Région Alsace");
        this.Add(Departement.RegionAquitaine, "Région Aquitaine");
        this.Add(Departement.RegionAuvergne, "Région Auvergne");
        this.Add(Departement.RegionBasseNormandie, "Région Basse-Normandie");
        this.Add(Departement.RegionBourgogne, "Région Bourgogne");
        this.Add(Departement.RegionBretagne, "Région Bretagne");
        this.Add(Departement.RegionCentre, "Région Centre");
        this.Add(Departement.RegionChampagneArdennes, "Région Champagne-Ardennes");
        this.Add(Departement.RegionCorse, "Région Corse");
        this.Add(Departement.RegionFrancheComte, "Région Franche-Comté");
        this.Add(Departement.RegionGuadeloupe, "Région Guadeloupe");
        this.Add(Departement.RegionGuyane, "Région Guyane");
        this.Add(Departement.RegionHauteNormandie, "Région Haute-Normandie");
        this.Add(Departement.RegionIleDeFrance, "Région Ile de France");
        this.Add(Departement.RegionReunion, "Région Réunion");
        this.Add(Departement.RegionLanguedocRoussillon, "Région Languedoc-Roussillon");
        this.Add(Departement.RegionLimousin, "Région Limousin");
        this.Add(Departement.RegionLorraine, "Région Lorraine");
        this.Add(Departement.RegionMartinique, "Région Martinique");
        this.Add(Departement.RegionMayotte, "Région Mayotte");
        this.Add(Departement.RegionMidiPyrenees, "Région Midi-Pyrénées");
        this.Add(Departement.RegionNordPasDeCalais, "Région Nord-Pas de Calais");
        this.Add(Departement.RegionPaysLoire, "Région Pays de Loire");
        this.Add(Departement.RegionPicardie, "Région Picardie");
        this.Add(Departement.RegionPoitouCharentes, "Région Poitou-Charentes");
        this.Add(Departement.RegionProvenceAlpesCoteAzur, "Région PACA");
        this.Add(Departement.RegionRhoneAlpes, "Région Rhône-Alpes");
        this.Add(Departement.TouteRegion, "Toutes régions");
    }

    /// <summary>
    /// Despite its name, every read returns the same shared instance, never a fresh dictionary.
    /// </summary>
    public static DepartementDictionary NewDictonary
    {
        get
        {
            // This unlocked check lets every read after initialisation skip the lock.
            if (s_Instance is null)
            {
                lock (s_SyncLock)
                {
                    // Second check inside the lock: if two threads both saw null, the one that
                    // enters later finds the instance already set, so only one dictionary is
                    // built.
                    s_Instance ??= new DepartementDictionary();
                }
            }

            // Returns the instance built by this call or by an earlier one.
            return s_Instance;
        }
    }
}
