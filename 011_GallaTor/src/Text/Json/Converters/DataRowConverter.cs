/*
 * Converts a DataRow into a flat JSON object keyed by its table's column names, in column order;
 * reading JSON back into a row is refused with NotSupportedException.
 */
using System.Data;
using System.Text.Json;
using System.Text.Json.Serialization;

namespace GallaTor.Text.Json.Converters
{
    public class DataRowConverter : JsonConverter<DataRow>
    {
        public override DataRow? Read(ref Utf8JsonReader reader, Type typeToConvert, JsonSerializerOptions options)
        {
            throw new NotSupportedException("Reading a DataRow from JSON is not supported.");
        }

        public override void Write(Utf8JsonWriter writer, DataRow dr,
            JsonSerializerOptions options)
        {
            // The column list comes from the owning table, so a row without one cannot be written
            // and is reported as a JsonException.
            DataTable? dt = dr.Table
                ?? throw new JsonException("The DataRow does not belong to a DataTable.");

            writer.WriteStartObject();

            foreach (DataColumn column in dt.Columns)
            {
                object? value = dr[column];

                // Both null and DBNull.Value become JSON null, so an empty database field never
                // turns into the empty string that ToString would give.
                if (value == null || value == DBNull.Value)
                {
                    writer.WriteNull(column.ColumnName);
                }
                else
                {
                    // Écrit la valeur sous forme de chaîne
                    writer.WriteString(column.ColumnName, value.ToString());
                }
            }

            writer.WriteEndObject();
        }
    }
}
