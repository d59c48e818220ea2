/*
 * Exposes two fixed values: the keyword "BULK_COPY" and the '¤' separator character.
 */
using System.Data.Common;

namespace GallaTor.Data.Common
{
    public static class DataConstants
    {
        public static string BulkCopyKeyword
        {
            get { return "BULK_COPY"; }
        }

        public static char Separator
        {
            get { return '¤'; }
        }
    }
}
