using System.Text;

namespace GallaTor.Extensions
{
    /// <summary>
    /// Extensions de la classe <see cref="System.Collections.IDictionary"/>
    /// </summary>
    public static class IDictionnaryExtensions
    {

        #region Extensions publiques

        /// <summary>
        /// Retourne le en output dans une seule string des éléments contenue dans le dictionnaire.
        /// </summary>
        /// <param name="dictionary">
        /// <see cref="System.Collections.IDictionary"/> à énumérer.
        /// </param>
        /// <returns>
        /// Retourne une string après l'énumération.
        /// </returns>
        /// <example>
        /// Source :
        /// <code>
        /// <![CDATA[
        /// Collections dic = new Dictionary<string, object>();
        /// dic.Add("Cle1", "Value1");
        /// dic.Add("Cle2", "Value2");
        /// dic.Add("Cle3", "Value3");
        /// dic.Add("Cle4", "Value4");
        /// 
        /// string txt = dic.EnumerateToString();
        /// ]]>
        /// </code>
        /// Résultat :
        /// <code>
        /// [Cle1]=Value1
        /// [Cle2]=Value2
        /// [Cle3]=Value3
        /// [Cle4]=Value4
        /// </code>
        /// </example>
        public static string EnumerateToString(this System.Collections.IDictionary dictionary)
        {
            // Instenciation du StringBuilder.
            StringBuilder sb = new StringBuilder();

            // On parcoure le disctionnaire
            foreach (System.Collections.DictionaryEntry entry in dictionary)
            {
                // Vérifie si la valeur est nulle
                if (entry.Value == null)
                {
                    // On retourne une valeur null
                    sb.AppendLine(StringExtensions.ToFormatInvariant("[{0}]={1}", entry.Key, "null"));
                }
                else
                {
                    // On retourne le couple <Key,Value> en string
                    sb.AppendLine(StringExtensions.ToFormatInvariant("[{0}]={1}", entry.Key, entry.Value));

                }
            }

            // Converti le StringBuilder en string
            return sb.ToString();
        }

        #endregion

    }
}
