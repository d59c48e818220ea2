/*
 * Represents a set of working days as a list of DayOfWeek values. The constructor needs at least
 * one day. The static properties hand out fresh preset lists. ToString gives a sorted text form,
 * and Semaine puts that text into its equality and cache key.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Linq;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.References
{
    [Serializable]
    public sealed class WorkingDays : System.Collections.ObjectModel.Collection<System.DayOfWeek>
    {
        /// <summary>
        /// Shared name table, read only by ToString.
        /// </summary>
        private static readonly DaysDictionary _daysDictionary = new DaysDictionary();

        public WorkingDays(params System.DayOfWeek[] days)
            : base()
        {
            // An empty argument throws. Duplicates are kept, so ToString would repeat a name.
            if (days.Length == 0)
            {
                throw new ArgumentNullException("days");
            }

            foreach (var item in days)
            {
                this.Add(item);
            }
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();

            // Sorting by enum value puts Sunday (0) first, so the same days in any order give the
            // same text, e.g. "Mon-Tue-Wed-Thu-Fri".
            foreach (var item in this.Items.OrderBy(x => (Int32)x))
            {
                if (sb.Length > 0)
                {
                    sb.Append('-');
                }

                sb.Append(_daysDictionary[item]);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Each get builds a new instance, so a caller changing it affects no one else.
        /// </summary>
        public static WorkingDays LundiVendredi
        {
            get
            {
                return new WorkingDays(
                     System.DayOfWeek.Monday, System.DayOfWeek.Tuesday, System.DayOfWeek.Wednesday, System.DayOfWeek.Thursday, System.DayOfWeek.Friday);
            }
        }

        public static WorkingDays All
        {
            get
            {
                return new WorkingDays(
                     System.DayOfWeek.Monday, System.DayOfWeek.Tuesday, System.DayOfWeek.Wednesday, System.DayOfWeek.Thursday, 
                     System.DayOfWeek.Friday, System.DayOfWeek.Saturday, System.DayOfWeek.Sunday);
            }
        }

        public static WorkingDays WeekEnd
        {
            get
            {
                return new WorkingDays(
                     System.DayOfWeek.Saturday, System.DayOfWeek.Sunday);
            }
        }

        public override int GetHashCode()
        {
            int hashC = 0;
            int p = 2;

            // Each item is raised to a power that starts at 2 and grows per position, so the
            // result depends on insertion order; Sunday adds 0. For LundiVendredi: 1, 8, 81, 1024
            // and 15625 XOR to 14673, and XOR with the count 5 gives 14676.
            foreach (var item in Items)
            {
                hashC = hashC ^ (int)Math.Pow((int)item, p);
                p++;
            }

            hashC ^= this.Count;

            return hashC;
        }

        private class DaysDictionary : Dictionary<DayOfWeek, string>
        {
            public DaysDictionary() : base()
            {
                this.Add(DayOfWeek.Sunday, "Sun");
                this.Add(DayOfWeek.Monday, "Mon");
                this.Add(DayOfWeek.Tuesday, "Tue");
                this.Add(DayOfWeek.Wednesday, "Wed");
                this.Add(DayOfWeek.Thursday, "Thu");
                this.Add(DayOfWeek.Friday, "Fri");
                this.Add(DayOfWeek.Saturday, "Sat");
            }
        }
    }
}
