/*
 * Turns an IConfiguration tree into a JsonNode by recursing through GetChildren. A node with an
 * index child becomes a JsonArray, any other node with children becomes a JsonObject keyed by
 * child key, and a childless section becomes a JSON value.
 */
using System;
using System.Text.Json.Nodes;
using Microsoft.Extensions.Configuration;

namespace GallaTor.Config;

/// <summary>
/// Classe d'extension pour la classe IConfiguration
/// </summary>
public static class ConfigurationExtensions
{
    /// <summary>
    /// Retourne la configuration en format Json à partir du IConfiguration
    /// </summary>
    public static JsonNode ToJson(this IConfiguration config) => Serialize(config);

    private static JsonNode Serialize(IConfiguration config)
    {
        JsonObject obj = new();

        foreach (IConfigurationSection child in config.GetChildren())
        {
            // LIST OBJECTS
            if (child.Path.EndsWith(":0", StringComparison.Ordinal))
            {
                // When any child path ends in ":0", all children of this node are serialized into
                // an array instead, so Items:0=a and Items:1=b give ["a","b"].
                JsonArray arr = [];

                foreach (IConfigurationSection itemConfig in config.GetChildren())
                {
                    arr.Add(Serialize(itemConfig));
                }

                return arr;
            }

            // SINGLE OBJECTS
            obj.Add(child.Key, Serialize(child));
        }

        // VALUE OBJECTS
        if (obj.Count == 0 && config is IConfigurationSection section)
        {
            // A childless section's text is tried as bool, then as decimal, and otherwise kept as
            // a string: "true" gives true and "12.5" gives 12.5.
            if (bool.TryParse(section.Value, out bool valueBool))
            {
                return JsonValue.Create(valueBool)!;
            }

            if (decimal.TryParse(section.Value, out decimal valueNum))
            {
                return JsonValue.Create(valueNum)!;
            }

            if (long.TryParse(section.Value, out long valueLong))
            {
                return JsonValue.Create(valueLong)!;
            }

            return JsonValue.Create(section.Value)!;
        }

        return obj;
    }
}
