/*
 * Compares two objects of the same runtime type by reading each public property returned by
 * GetProperties through reflection and testing each pair with object.Equals. Property lists are
 * cached per type in a static dictionary that is filled under a lock, so repeated comparisons
 * reflect over a given type once.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using GallaTor.Extensions;

namespace GallaTor.Core;

/// <summary>
/// Classe qui permet de comparer les valeurs des propriétés d'un objet
/// </summary>
[Obsolete("Cette classe est obsolète et elle va être retirée dans une prochaine version")]
public static class ObjectComparer
{
    //Dictionnaire d'optimisation
    private static readonly ObjectDefinitionDictionary s_DicObject = new();

    /// <summary>
    /// Serializes the filling of s_DicObject so that two threads missing the same type don't both
    /// add it.
    /// </summary>
    private static readonly object s_Lock = new();

    public static bool ValueEquals(object? value1, object? value2)
    {
        //Valeurs nulles
        if (value1 is null && value2 is not null)
        {
            return false;
        }

        if (value1 is not null && value2 is null)
        {
            return false;
        }

        if (value1 is null && value2 is null)
        {
            return true;
        }

        //On test si les valeurs ne sont pas du même type
        string? firstTypeName = value1!.GetType().ToString();
        string? secondTypeName = value2!.GetType().ToString();

        // Types are compared by full name, so an int against a long, or a base class against a
        // derived one, throws InvalidOperationException instead of returning false.
        if ((firstTypeName ?? string.Empty) != (secondTypeName ?? string.Empty))
        {
            throw new InvalidOperationException(LansaVel.ObjectComparer_ValueEquals_InvalidOperationException);
        }

        //Sinon on test la valeur des propriétés
        IEnumerable<PropertyInfo> props = GetClassProperties(value1.GetType());

        object? prop1;
        object? prop2;

        // The first property whose values differ ends the scan with false; nested objects are
        // compared with their own Equals, not recursively.
        foreach (PropertyInfo item in props)
        {
            prop1 = item.GetValue(value1, default);
            prop2 = item.GetValue(value2, default);

            if (!object.Equals(prop1, prop2))
            {
                return false;
            }
        }

        return true;
    }

    private static IEnumerable<PropertyInfo> GetClassProperties(Type objType)
    {
        if (!s_DicObject.TryGetValue(objType, out IEnumerable<PropertyInfo>? props))
        {
            //Lock
            lock (s_Lock)
            {
                // Checked again under the lock because another thread may have cached the type
                // between the first lookup and taking the lock.
                if (s_DicObject.TryGetValue(objType, out props))
                {
                    return props;
                }
                else
                {
                    props = [.. objType.GetProperties()];
                    s_DicObject.Add(objType, props);
                    return props;
                }
            }
        }
        else
        {
            return props;
        }
    }
    private sealed class ObjectDefinitionDictionary : Dictionary<Type, IEnumerable<PropertyInfo>>
    { }
}
