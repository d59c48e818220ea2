using System.Globalization;

namespace GallaTor.Extensions
{
    /// <summary>
    /// Environne les extensions sur les variables du <see cref="System.DateTime"/>
    /// </summary>
    public static class DateExtensions
    {
        /// <summary>
        /// Convertit un <see cref="System.DateTime">Date</see> en string, selon les spécifications de format paramétrées.
        /// </summary>
        /// <param name="dDate">Date/time à formater</param>
        /// <param name="format">Format de date</param>
        /// <returns>La date au format désiré.</returns>
        public static string ToCustomString(this System.DateTime dDate, string format)
        {
            //retour de la date au format à partir de la date appelant
            return dDate.ToString(format, CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// True when any time-of-day part down to the millisecond is non-zero; ticks finer than a
        /// millisecond are ignored, so a date at midnight plus 500 ticks still counts as having no
        /// time. Kind and time zone play no part.
        /// </summary>
        public static bool HasTime(this System.DateTime dDate)
        {
            //s'il y a des heures
            if (dDate.Hour != 0)
                return true;
            //s'il y a des minutes
            if (dDate.Minute != 0)
                return true;
            //s'il y a des secondes
            if (dDate.Second != 0)
                return true;
            //s'il y a des millisecondes
            if (dDate.Millisecond != 0)
                return true;
            //sinon la date n'a pas de temps
            return false;
        }
    }
}
