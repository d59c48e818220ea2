/*
 * Maps string keys to DBVersion values, adding nothing to Dictionary.
 */
namespace GallaTor.Data
{
    using System.Collections.Generic;

    public sealed class DBVersionDictionary : Dictionary<string, DBVersion>
    {

        public DBVersionDictionary() : base()
        {
        }


    }
}
