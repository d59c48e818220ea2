/*
 * Writes an Erreur as a flat JSON object of five named properties and rebuilds it from such an
 * object through its constructor, so Read and Write must keep the same property names.
 */
using System.Net;
using System.Text.Json;
using System.Text.Json.Serialization;

namespace GallaTor.Domain.Primitives
{
  /// <summary>
  /// Sérialise une <see cref="Erreur"/> en jSON et la relit (son constructeur n'est pas public).
  /// </summary>
  public sealed class ErrorJsonConverter : JsonConverter<Erreur>
  {
    public override Erreur Read(ref Utf8JsonReader reader, Type typeToConvert, JsonSerializerOptions options)
    {
      // A JSON null reads back as a null Erreur.
      if (reader.TokenType == JsonTokenType.Null)
      {
        return null;
      }

      using var doc = JsonDocument.ParseValue(ref reader);
      var root = doc.RootElement;
      // A missing or non-string property becomes an empty string rather than failing the read.
      string Text(string name) => root.TryGetProperty(name, out var p) && p.ValueKind == JsonValueKind.String ? p.GetString() : string.Empty;
      int Number(string name, int defaut) => root.TryGetProperty(name, out var p) && p.ValueKind == JsonValueKind.Number ? p.GetInt32() : defaut;

      // A missing category falls back to 0 and a missing status to 400, so {"Code":"X"} reads as
      // category 0, status BadRequest, empty message and property name.
      return new Erreur((ErrorCategory)Number(nameof(Erreur.Category), 0), Text(nameof(Erreur.Code)), Text(nameof(Erreur.Message)),
        Text(nameof(Erreur.PropertyName)), (HttpStatusCode)Number(nameof(Erreur.HttpStatusCode), (int)HttpStatusCode.BadRequest));
    }

    public override void Write(Utf8JsonWriter writer, Erreur value, JsonSerializerOptions options)
    {
      writer.WriteStartObject();
      // Enums are written as their integer values, which Read casts back.
      writer.WriteNumber(nameof(Erreur.Category), (int)value.Category);
      writer.WriteString(nameof(Erreur.Code), value.Code);
      writer.WriteString(nameof(Erreur.Message), value.Message);
      writer.WriteString(nameof(Erreur.PropertyName), value.PropertyName);
      writer.WriteNumber(nameof(Erreur.HttpStatusCode), (int)value.HttpStatusCode);
      writer.WriteEndObject();
    }
  }
}
