using System;
using System.Collections.Generic;
using System.Data;

namespace GallaTor.Update
{
    /// <summary> Extensions publiés </summary>
    public sealed class ExtensionPublication
    {
        /// <summary> Initialise l'extension </summary>
        /// <param name="extension">"*.dll"; "*.frm"</param>
        public ExtensionPublication(string extension)
        {
            if (string.IsNullOrWhiteSpace(extension))
            {
                throw new ArgumentNullException("extension");
            }

            Extension = extension;
        }

        /// <summary> Recharge l'objet depuis le datarow </summary>
        /// <param name="dRow">Doit contenir une colonne "Ext"</param>
        public ExtensionPublication(DataRow dRow)
        {
            if (dRow == null)
            {
                throw new ArgumentNullException("dRow");
            }

            Extension = dRow["Ext"].ToString();
        }

        /// <summary> "*.dll"; "*.frm"; ... </summary>
        public string Extension { get; private set; }

        /// <summary> Conversion en DataRow </summary>
        /// <param name="tb">DataTable doit contenir une colonne Ext</param>
        public DataRow GetRow(DataTable tb)
        {
            if (tb == null)
            {
                throw new ArgumentNullException("tb");
            }

            DataRow retour = tb.NewRow();
            retour["Ext"] = Extension;
            return retour;
        }
    }

    internal sealed class ExtensionPublicationDictionary : Dictionary<string, ExtensionPublication>
    {
    }
}
