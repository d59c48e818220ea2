/*
 * Serializes an object to JSON with System.Text.Json and masks the values of properties marked
 * with HideInLogAttribute. HideToJson serializes once and parses the text into a JsonDocument.
 * CheckProperties and InnerCheckProperty then walk the CLR object and the JSON tree side by side,
 * matching each property to its serialized name through JsonName. Each hidden value yields a
 * ReplaceData pair: the exact "name":value text as written, and its masked form. These pairs are
 * collected in one list passed through the recursion. Masking is applied at the end by plain text
 * replacement on the serialized string, so the pairs must reproduce the serializer's output
 * character for character, including the separator chosen by WriteIndented.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.Json;
using System.Text.Json.Serialization;
using GallaTor.Extensions;
using Microsoft.Extensions.Logging;

namespace GallaTor.Logging;

/// <summary>
/// Ce type est utilisé pour la masquer du fichier de logs les données sensibles comme les
/// mots de passe.
/// </summary>
internal sealed class HideSecretsHelper
{
    /// <summary>
    /// Retourne un objet Json valide indenté qui peut être utilisé pour logger des informations
    /// de manière sécurisée. Toutes les propriétés ayant l'attribut <see cref="HideInLogAttribute"/>
    /// seront nettoyées de leur valeur et sera intégralement écrasée par le remplacement spécifié
    /// dans le constructeur de l'attribut.
    /// </summary>
    /// <param name="logger">
    /// Loggueur optionnel dans lequel seront écrit les détails des propriétés qui n'ont pas pu être
    /// analysées.
    /// </param>
    /// <param name="obj">Objet à convertir en un json intégralement sécurisé.</param>
    /// <param name="options">Options à utiliser pour la serialisation en json.</param>
    public static string HideToJson(ILogger? logger, object? obj, JsonSerializerOptions? options)
    {
        // A null object gives the JSON literal null without serializing anything.
        if (obj == null)
        {
            return "null";
        }
        else if (!obj.GetType().IsClass || obj is string)
        {
            // Value types and strings have no properties to walk, so they are refused with
            // ArgumentException.
            throw new ArgumentException(CB_Logging.HideSecretsHelper_HideJson_ArgumentException.ToFormatInvariant(
                "obj", nameof(HideToJson)));
        }

        // This serialized text is what gets returned; the later steps only rewrite fragments of
        // it.
        string json = JsonSerializer.Serialize(obj, options);

        // Parsing the text back gives a tree whose raw element text matches the string, which the
        // built fragments rely on.
        var dom = JsonDocument.Parse(json);
        // When indented, the serializer writes ": " between a name and its value, and ":"
        // otherwise; the searched fragments must use the same separator.
        bool indented = false;
        if(options!=null)
        {
            indented = options.WriteIndented;
        }
        // The walk starts with an empty mask, so at the root only properties carrying the
        // attribute are hidden. The naming policy is passed on so looked-up names match the
        // serialized ones.
        IList<ReplaceData> replacements = CheckProperties(
            new List<ReplaceData>(), logger, obj, dom.RootElement, string.Empty, indented, options?.PropertyNamingPolicy);

        //replace all hidden values in json string
        foreach (var rep in replacements)
        {
            // string.Replace changes every occurrence of the fragment anywhere in the json. An
            // empty Real is skipped because Replace rejects an empty old value.
            if (!string.IsNullOrEmpty(rep.Real))
            {
                json = json.Replace(rep.Real, rep.Log);
            }
        }

        return json;
    }

    /// <summary>
    /// Public properties of the runtime type are looked up by serialized name in the JSON object. A
    /// null object adds nothing and returns the list as it came in.
    /// </summary>
    private static IList<ReplaceData> CheckProperties(IList<ReplaceData> replacements,
                                                      ILogger? logger,
                                                      object? obj,
                                                      JsonElement jsonElement,
                                                      string replace,
                                                      bool indented,
                                                      JsonNamingPolicy? namingPolicy)
    {
        if (obj != null)
        {
            foreach (var property in obj.GetType().GetProperties())
            {
                // The lookup uses the name the serializer wrote, so only a property that the
                // serializer left out is not found, and it is only reported at debug level.
                if (jsonElement.TryGetProperty(JsonName(property, namingPolicy), out JsonElement propertyValue))
                {
                    replacements = InnerCheckProperty(replacements, logger, obj, property, propertyValue, replace, indented, namingPolicy);
                }
                else
                {
                    if (logger != null && logger.IsEnabled(LogLevel.Debug))
                    {
                        logger.LogDebug("HideSecretsHelper.CheckProperties : La propriété nommée '{Name}' n'a pas pu être "
                            + "traitée car elle n'a pu être chargée.", property.Name);
                    }
                }
            }
        }

        return replacements;
    }

    /// <summary>
    /// Dispatches on the JSON value kind: objects and arrays recurse, and scalars end in
    /// CheckPropertyForAttribute. The replace argument is a mask inherited from an enclosing hidden
    /// property; when it is empty, only the property's own attribute decides.
    /// </summary>
    private static IList<ReplaceData> InnerCheckProperty(IList<ReplaceData> replacements,
                                                         ILogger? logger,
                                                         object obj,
                                                         PropertyInfo property,
                                                         JsonElement jsonElement,
                                                         string replace,
                                                         bool indented,
                                                         JsonNamingPolicy? namingPolicy)
    {
        JsonValueKind valueKind = jsonElement.ValueKind;
        Type propertyType = property.PropertyType;

        switch (valueKind)
        {
            case JsonValueKind.Object:
                // When array items are walked, this method gets the item as obj and the array's
                // property, whose type is a collection. In that case the item itself is the object
                // to walk, rather than a value read from it.
                var newObj = (propertyType.IsTypeOf<IEnumerable>()) ? obj : property.GetValue(obj);
                var propertyInfo = InnerCheckPropertyForAttribute(property);
                // The mask handed down to the nested properties comes from this property's
                // attribute. With an attribute, every scalar inside the nested object is masked;
                // without one, only attributes deeper down apply.
                if (propertyInfo == null)
                {
                    replacements = CheckProperties(replacements, logger, newObj, jsonElement, string.Empty, indented, namingPolicy);
                }
                else
                {
                    replacements = CheckProperties(replacements, logger, newObj, jsonElement, propertyInfo.Remplacement, indented, namingPolicy);
                }
                break;

            case JsonValueKind.Array:
                var arrayPropertyInfo = InnerCheckPropertyForAttribute(property);
                // obj is the owner when the property's declaring type fits it. Otherwise obj is
                // itself an element of an outer array, as with nested arrays, and is enumerated
                // directly.
                var isOwner = property.DeclaringType!.IsInstanceOfType(obj);
                var valueForArray = isOwner ? (IEnumerable?)property.GetValue(obj) : obj as IEnumerable;
                var jsonElements = jsonElement.EnumerateArray().ToArray();
                var i = 0;
                var arrayReplace = arrayPropertyInfo == null ? replace : arrayPropertyInfo.Remplacement;
                // Only the owner adds a whole-array entry, which turns "name":[...] into the same
                // array with its scalar items masked. Elements are still visited one by one
                // afterwards, so objects inside are masked field by field.
                if (isOwner && !string.IsNullOrEmpty(arrayReplace))
                {
                    string arrayColon = indented ? ": " : ":";
                    string arrayName = JsonName(property, namingPolicy);
                    replacements.Add(new ReplaceData
                    {
                        Real = $"\"{arrayName}\"{arrayColon}{jsonElement.GetRawText()}",
                        Log = $"\"{arrayName}\"{arrayColon}{MaskArrayText(jsonElement, arrayReplace)}",
                    });
                }
                if (valueForArray != null)
                {
                    foreach (var o in valueForArray)
                    {
                        // Items are paired with JSON elements by position, relying on enumeration
                        // yielding them in the same order and number the serializer wrote.
                        var jsonElement2 = jsonElements[i];

                        if (arrayPropertyInfo == null)
                        {
                            replacements = InnerCheckProperty(replacements, logger, o, property, jsonElement2, replace, indented, namingPolicy);
                        }
                        else
                        {
                            replacements = InnerCheckProperty(replacements, logger, o, property, jsonElement2, arrayPropertyInfo.Remplacement, indented, namingPolicy);
                        }

                        i++;
                    }
                }
                break;

            case JsonValueKind.String:
                // The raw text minus its surrounding quotes keeps escape sequences exactly as
                // serialized, so the rebuilt fragment matches the json string; addQuotes puts the
                // quotes back.
                replacements = CheckPropertyForAttribute(replacements, property, jsonElement.GetRawText()[1..^1], true, replace, indented, namingPolicy);
                break;

            case JsonValueKind.Number:
                // Numbers, booleans and null are written without quotes, so their literal text is
                // used and no quotes are added.
                replacements = CheckPropertyForAttribute(replacements, property, jsonElement.ToString(), false, replace, indented, namingPolicy);
                break;

            case JsonValueKind.True:
                replacements = CheckPropertyForAttribute(replacements, property, "true", false, replace, indented, namingPolicy);
                break;

            case JsonValueKind.False:
                replacements = CheckPropertyForAttribute(replacements, property, "false", false, replace, indented, namingPolicy);
                break;

            case JsonValueKind.Null:
                replacements = CheckPropertyForAttribute(replacements, property, "null", false, replace, indented, namingPolicy);
                break;

            // Only Undefined is left here. With a logger it is reported and left unmasked; without
            // one the call fails with InvalidOperationException.
            default:
                if (logger != null)
                {
                    logger.LogWarning(
                        "Le type '{JsonKind}' de la propriété '{Name}' n'est actuellement pas pris en charge. "
                            + "Cette propriété n'a par conséquent pas pû être sécurisée en cas de présence "
                            + "de l'attribut [HideInLog].",
                        valueKind, property.Name);
                    break;
                }
                else
                {
                    throw new InvalidOperationException(CB_Logging.HideSecretsHelper_InnerCheckProperty_TypeNotSupported.ToFormatInvariant(
                        valueKind, property.Name));
                }
        }

        return replacements;
    }

    /// <summary>
    /// Rebuilds an array's raw text with each scalar item replaced, copying everything between
    /// items unchanged. Items are found in order with IndexOf, starting after the previous match.
    /// Nested arrays are masked recursively, and objects are kept because their fields get entries
    /// of their own.
    /// </summary>
    private static string MaskArrayText(JsonElement array, string replaceItem)
    {
        var raw = array.GetRawText();
        var masked = new StringBuilder();
        var pos = 0;
        foreach (var item in array.EnumerateArray())
        {
            var itemRaw = item.GetRawText();
            // Example with mask ***: in [1,"a"], item 1 is found at 1, so "[" is copied and pos
            // becomes 2. Item "a" is found at 3, so "," is copied, "***" in quotes is appended and
            // pos becomes 6. The closing "]" is copied after the loop, giving [***,"***"].
            var start = raw.IndexOf(itemRaw, pos, StringComparison.Ordinal);
            masked.Append(raw, pos, start - pos);
            masked.Append(item.ValueKind switch
            {
                JsonValueKind.Array => MaskArrayText(item, replaceItem),
                JsonValueKind.Object => itemRaw,
                JsonValueKind.String => $"\"{replaceItem}\"",
                _ => replaceItem,
            });
            pos = start + itemRaw.Length;
        }
        masked.Append(raw, pos, raw.Length - pos);
        return masked.ToString();
    }

    private static HideInLogAttribute? InnerCheckPropertyForAttribute(PropertyInfo property)
    {
        // Only an attribute declared on the property itself is read (inherit is false), and the
        // first one found is used.
        var attrs = property.GetCustomAttributes(typeof(HideInLogAttribute), false);
        if (attrs.Length > 0)
        {
            return (HideInLogAttribute)attrs[0];
        }
        else
        {
            return null;
        }
    }

    private static IList<ReplaceData> CheckPropertyForAttribute(IList<ReplaceData> replacements,
                                                                PropertyInfo property,
                                                                string currentValue,
                                                                bool addQuotes,
                                                                string replace,
                                                                bool indented,
                                                                JsonNamingPolicy? namingPolicy)
    {
        // An inherited mask takes priority over the property's own attribute. With neither, the
        // property is not hidden and no entry is added.
        var replaceItem = replace;
        if (string.IsNullOrEmpty(replaceItem))
        {
            var hideInLog = InnerCheckPropertyForAttribute(property);
            if (hideInLog != null)
            {
                replaceItem = hideInLog.Remplacement;
            }
        }

        if (string.IsNullOrEmpty(replaceItem))
        {
            return replacements;
        }

        // Example, not indented, mask ****, string property Password holding abc: Real is
        // "Password":"abc" and Log is "Password":"****".
        var replacement = new ReplaceData();
        string name = JsonName(property, namingPolicy);
        string colon = ":";
        if (indented) colon = ": ";
        if (addQuotes)
        {
            replacement.Real = $"\"{name}\"{colon}\"{currentValue}\"";
            replacement.Log = $"\"{name}\"{colon}\"{replaceItem}\"";
        }
        else
        {
            replacement.Real = $"\"{name}\"{colon}{currentValue}";
            replacement.Log = $"\"{name}\"{colon}{replaceItem}";
        }
        replacements.Add(replacement);

        return replacements;
    }

    /// <summary>
    /// The name the serializer writes for the property: its [JsonPropertyName], else the name the
    /// naming policy gives, else the CLR name.
    /// </summary>
    private static string JsonName(PropertyInfo property, JsonNamingPolicy? namingPolicy)
        => property.GetCustomAttribute<JsonPropertyNameAttribute>()?.Name
           ?? namingPolicy?.ConvertName(property.Name)
           ?? property.Name;

    /// <summary>
    /// Real is the exact fragment to find in the serialized json, and Log is the text put in its
    /// place.
    /// </summary>
    private sealed class ReplaceData
    {
        public string? Real { get; set; }

        public string? Log { get; set; }
    }
}
