/*
 * Builds the set of public holiday dates for one year and one calendar type. Jour.EstJourFerie
 * queries it with Contains. The constructor reads the dates from the year object and picks the
 * list by calendar type.
 */
using GallaTor.Extensions;
using GallaTor.Objets.Resources;
using System;
using System.Collections.Generic;

namespace GallaTor.Objets.References
{
    ///<summary>Représente l'ensemble des jours fériés de l'année pour un type du calendrier spécifique.</summary>
    public sealed class JoursFeriesSet : HashSet<DateTime>
    {
        ///<summary>Créer une instance de la classe.</summary>
        ///¬
        ///<param name="an">L'année cible.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public JoursFeriesSet(Annee an, TypeCalendrier cal)
        {
            if (an == null) throw new ArgumentNullException(nameof(an));

            // This list makes 15 Add calls. The other calendar type makes 13, leaving out
            // VendrediSaint and LendemainNoel.
            if (cal == TypeCalendrier.FranceAlsaceMoselle)
            {
                //Jours fériés
                this.Add(an.PremierJanvier);
                // HashSet.Add ignores a date already present. In a year where two holidays fall on
                // the same date, Count is lower than the number of calls.
                this.Add(an.VendrediSaint);
                this.Add(an.Paques);
                this.Add(an.LundiPaques);
                this.Add(an.FeteTravail);
                this.Add(an.Armistice1945);
                this.Add(an.Ascension);
                this.Add(an.Pentecote);
                this.Add(an.LudiPentecote);
                this.Add(an.QuatorzeJuillet);
                this.Add(an.Assomption);
                this.Add(an.Toussaint);
                this.Add(an.Armistice1918);
                this.Add(an.Noel);
                this.Add(an.LendemainNoel);
            }
            else if (cal == TypeCalendrier.FranceHorsAlsaceMoselle)
            {
                //Jours fériés
                this.Add(an.PremierJanvier);
                this.Add(an.Paques);
                this.Add(an.LundiPaques);
                this.Add(an.FeteTravail);
                this.Add(an.Armistice1945);
                this.Add(an.Ascension);
                this.Add(an.Pentecote);
                this.Add(an.LudiPentecote);
                this.Add(an.QuatorzeJuillet);
                this.Add(an.Assomption);
                this.Add(an.Toussaint);
                this.Add(an.Armistice1918);
                this.Add(an.Noel);
            }
            else
            {
                // Any other calendar type, NONE included, throws here. So EstJourFerie,
                // EstJourOuvrable and EstJourOuvre also throw for it.
                throw new ArgumentException(CB_Objets_References.JourFerieSet_Ctor_Calendrier_ArgumentException.ToFormatInvariant(cal));
            }
        }
    }
}
