using System;
using System.Collections.Generic;

namespace GallaTor.Extensions
{
    /// <summary>
    /// Extensions de la classe <see cref="Array"/>
    /// </summary>
    public static class ObjectArrayExtensions
    {

        #region Extensions publiques

        /// <summary>
        /// Ajoute la valeur indiqué au debut du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinBefore(this object[] array, object p1)
            => JoinBefore(array, p1, null, null, null);
        /// <summary>
        /// Ajoute les valeurs indiqués au debut du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p2">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinBefore(this object[] array, object p1, object? p2)
            => JoinBefore(array, p1, p2, null, null);
        /// <summary>
        /// Ajoute les valeurs indiquées au debut du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p2">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p3">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinBefore(this object[] array, object p1, object? p2, object? p3)
            => JoinBefore(array, p1, p2, p3, null);
        /// <summary>
        /// Ajoute les valeurs indiquées au debut du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p2">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p3">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p4">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinBefore(this object[] array, object p1, object? p2, object? p3, object? p4)
        {
            // Stockage des valeurs à ajouté.
            List<object?> lstArray = new List<object?>() { p1 };

            // Null optional values are dropped rather than inserted, so a null meant to be stored
            // is lost, while p1 is always added even when null.
            if (p2 != null)
                lstArray.Add(p2);
            // Only non-null values keep their place in the p2, p3, p4 order.
            if (p3 != null)
                lstArray.Add(p3);
            // With array [a, b] and p1 = x, p4 = y the result is [x, y, a, b].
            if (p4 != null)
                lstArray.Add(p4);

            // On parcour les valeurs du tableau
            foreach (object? obj in array)
                lstArray.Add(obj);

            // On retourne le tableau.
            return lstArray.ToArray();
        }
        /// <summary>
        /// Ajoute la valeur indiqué à la fin du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinAfter(this object[] array, object p1)
            => JoinAfter(array, p1, null, null, null);
        /// <summary>
        /// Ajoute les valeurs indiqué à la fin du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p2">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinAfter(this object[] array, object p1, object? p2)
            => JoinAfter(array, p1, p2, null, null);
        /// <summary>
        /// Ajoute les valeurs indiquées à la fin du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p2">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p3">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinAfter(this object[] array, object p1, object? p2, object? p3)
            => JoinAfter(array, p1, p2, p3, null);
        /// <summary>
        /// Ajoute les valeurs indiquées à la fin du tableau courant.
        /// </summary>
        /// <param name="array">
        /// Tableau courant
        /// </param>
        /// <param name="p1">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p2">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p3">
        /// Valeur à ajouter.
        /// </param>
        /// <param name="p4">
        /// Valeur à ajouter.
        /// </param>
        /// <returns>
        /// <paramref name="array"/> traité.
        /// </returns>
        public static object?[] JoinAfter(this object[] array, object p1, object? p2, object? p3, object? p4)
        {
            // Stockage des valeurs à ajouté.
            List<object?> lstArray = new List<object?>();

            // On parcour les valeurs du tableau
            foreach (object? obj in array)
                lstArray.Add(obj);

            // p1 is always appended, even when null. The following values are appended only when
            // they are not null.
            lstArray.Add(p1);
            // Filtering out null means the result length can be shorter than array plus four.
            if (p2 != null)
                lstArray.Add(p2);
            // The added values keep their order p2 then p3.
            if (p3 != null)
                lstArray.Add(p3);
            // With array [a] and p1 = x, p3 = z the result is [a, x, z].
            if (p4 != null)
                lstArray.Add(p4);

            // On retourne le tableau.
            return lstArray.ToArray();
        }

        #endregion

    }
}
