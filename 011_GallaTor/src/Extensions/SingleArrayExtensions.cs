using System;
using System.Collections.Generic;

namespace GallaTor.Extensions
{
    /// <summary>
    /// These are conversions of float arrays into double arrays.
    /// </summary>
    public static class SingleArrayExtensions
    {
        /// <summary>
        /// Each float widens to double exactly with no loss, but its binary error shows up, so 0.1f
        /// becomes 0.100000001490116. A null array throws NullReferenceException, and an empty
        /// array returns an empty one.
        /// </summary>
        public static double[] ToDouble(this Single[] sValues)
        {
            // Stockage des valeurs
            List<double> lstValues = new List<double>();

            // The bound is Length - 1, inclusive, so an empty array runs no iteration.
            for (int i = 0, loopTo = sValues.Length - 1; i <= loopTo; i++)
            {
                // Convert et stockage de la valeur double.
                lstValues.Add(sValues[i]);
            }

            // On retourne le résultat
            return lstValues.ToArray();
        }
    }
}
