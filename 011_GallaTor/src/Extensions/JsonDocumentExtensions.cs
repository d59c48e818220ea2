using GallaTor.Extensions;
using System.Text;
using System.Text.Json;

namespace GallaTor.Extensions;

/// <summary>
/// This holds serialisation helpers for JsonDocument.
/// </summary>
public static class JsonDocumentExtensions {
    /// <summary>
    /// Retourne la chaine Json non indentée.
    /// </summary>
    /// <param name="jdoc">
    /// <see cref="JsonDocument"/>
    /// </param>
    /// <returns>
    /// La chaine Json non indentée.
    /// </returns>
    public static string ToJsonString(this JsonDocument jdoc)
        => ToJsonString(jdoc, indented: false);

    /// <summary>
    /// Retourne la chaine Json indentée si <paramref name="indented"/> est vrai.
    /// </summary>
    /// <param name="jdoc">
    /// <see cref="JsonDocument"/>
    /// </param>
    /// <param name="indented">
    /// Liste indentée.
    /// </param>
    /// <returns>
    /// Retourne la chaine Json indentée si <paramref name="indented"/> est vrai.
    /// </returns>
    public static string ToJsonString(this JsonDocument jdoc, bool indented) {
        using MemoryStream ms = new MemoryStream();
        using Utf8JsonWriter writer = new Utf8JsonWriter(ms, new JsonWriterOptions {
            Indented = indented
        });

        // The writer buffers its output, so without Flush the stream would be empty or truncated.
        jdoc.WriteTo(writer);
        // Flush must come before ToArray; the using blocks only dispose the objects at the end of
        // the method.
        writer.Flush();
        // The output is decoded as UTF-8 with no BOM, because Utf8JsonWriter never writes one.
        return Encoding.UTF8.GetString(ms.ToArray());
    }
}
