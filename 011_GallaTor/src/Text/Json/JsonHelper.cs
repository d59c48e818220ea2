using System.Text.Json;

namespace GallaTor.Text.Json
{
    public static class JsonHelper
    {
        /// <summary>
        /// Liste d'options de sérialisation/déserialisation Json pour écriture avec indentation.
        /// </summary>
        public static JsonSerializerOptions OptionsWriteIndented => new JsonSerializerOptions() { WriteIndented = true };
    }
}
