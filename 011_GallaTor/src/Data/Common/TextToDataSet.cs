/*
 * Loads a delimited text file into a new DataSet holding one table of string columns. The first
 * line supplies the column names, which are cleaned and made unique, and each remaining non-blank
 * line becomes one row. The delimiter is used as a set of characters, so ";," splits on either
 * character.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace GallaTor.Data.Common;

public static class TextToDataSet
{
    public static DataSet Convert(string file, string tableName, string delimiter)
    {
        if (file is null)
        {
            throw new ArgumentNullException(nameof(file));
        }

        if (tableName is null)
        {
            throw new ArgumentNullException(nameof(tableName));
        }

        if (delimiter is null)
        {
            throw new ArgumentNullException(nameof(delimiter));
        }

        using (DataSet result = new())
        {
            result.Locale = CultureInfo.InvariantCulture;

            using StreamReader srFile = new(file, Encoding.Default);
            // Only a file with no lines at all throws here; a blank first line passes.
            string firstLine = srFile.ReadLine() ?? throw new InvalidOperationException(CB_Data_Common.TextToDataSet_Convert_InvalidOperation_FirstLineEmpty);
            string[] strHeader = firstLine.Split(delimiter.ToCharArray());
            DataTable? table = result.Tables.Add(tableName) ?? throw new InvalidOperationException(CB_Data_Common.TextToDataSet_Convert_InvalidOperation_TableNotCreated);

            //Importation des entêtes de colonnes
            foreach (string columnTitle in strHeader)
            {
                bool blnColumnAdded = false;
                string sfx = string.Empty;
                int i = 0;

                // Cleaning runs after the suffix is appended, and the loop repeats until a free
                // name is found: headers No;No;No become No, No_1 and No_2, and "Prix #" becomes
                // "Prix_".
                while (!blnColumnAdded)
                {
                    // Validation de la présence d'accent
                    string strColumnTitle = $"{columnTitle}{sfx}";

                    // Le remplacement des caractères causant problème à un column, est effectué ici.
                    strColumnTitle = strColumnTitle.Replace("#", string.Empty);
                    strColumnTitle = strColumnTitle.Replace("'", "_");
                    strColumnTitle = strColumnTitle.Replace("&", string.Empty);
                    strColumnTitle = strColumnTitle.Replace("é", "e");
                    strColumnTitle = strColumnTitle.Replace("è", "e");
                    strColumnTitle = strColumnTitle.Replace(" ", "_");

                    if (!table.Columns.Contains(strColumnTitle))
                    {
                        _ = table.Columns.Add(strColumnTitle);
                        blnColumnAdded = true;
                    }
                    else
                    {
                        //Si la colonne existe déjà, on rajoute un suffixe '_1'
                        _ = Math.Max(Interlocked.Increment(ref i), i - 1);
                        sfx = $"_{i.ToString(CultureInfo.InvariantCulture)}";
                    }
                }
            }

            //Lecture de la balance de lignes
            string line = srFile.ReadToEnd();

            // Splits on each character of Environment.NewLine separately; with "\r\n" this leaves
            // empty strings between rows, which the blank check below drops along with
            // whitespace-only lines.
            string[] lines = line.Split(Environment.NewLine.ToCharArray());

            foreach (string extLine in lines)
            {
                // On rentre pas les lignes vides dans la dataTable
                if (extLine.Trim().Length > 0)
                {
                    string[] values = extLine.Split(delimiter.ToCharArray());
                    // Fields fill the columns left to right; fewer fields leave the later columns
                    // empty, and more fields than columns make Rows.Add throw ArgumentException.
                    _ = table.Rows.Add(values);
                }
            }

            return result;
        }
    }
}
