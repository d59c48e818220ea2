/*
 * Collects the public holiday dates of one year, taken from the properties of Annee, into a
 * HashSet so that Jour.EstJourFerie can test a date by membership; the calendar type decides which
 * dates are added.
 */
using GallaTor.Extensions;
using System;
using System.Collections.Generic;

namespace GallaTor.TimeDateHelpers
{
	public sealed class JoursFeriesSet : HashSet<DateTime>
	{
		public JoursFeriesSet(Annee an, TypeCalendrier cal)
		{
			if (an == null)
			{
				throw new ArgumentNullException(nameof(an));
			}

			// The Alsace-Moselle list adds VendrediSaint and LendemainNoel to the other list, and
			// dates that coincide are stored once.
			if (cal == TypeCalendrier.FranceAlsaceMoselle)
			{
				Add(an.PremierJanvier);
				Add(an.VendrediSaint);
				Add(an.LundiPaques);
				Add(an.FeteTravail);
				Add(an.Armistice1945);
				Add(an.Ascension);
				Add(an.LundiPentecote);
				Add(an.QuatorzeJuillet);
				Add(an.Assomption);
				Add(an.Toussaint);
				Add(an.Armistice1918);
				Add(an.Noel);
				Add(an.LendemainNoel);
			}
			else if (cal == TypeCalendrier.FranceHorsAlsaceMoselle)
			{
				Add(an.PremierJanvier);
				Add(an.LundiPaques);
				Add(an.FeteTravail);
				Add(an.Armistice1945);
				Add(an.Ascension);
				Add(an.LundiPentecote);
				Add(an.QuatorzeJuillet);
				Add(an.Assomption);
				Add(an.Toussaint);
				Add(an.Armistice1918);
				Add(an.Noel);
			}
			else
			{
				throw new ArgumentException(CB_TimeDateHelpers.JourFerieSet_Ctor_Calendrier_ArgumentException.ToFormatInvariant(cal));
			}
		}
	}
}
