using GallaTor.Core;
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Reflection;
using System.Reflection.Emit;
using Microsoft.CSharp.RuntimeBinder;

namespace GallaTor.Extensions;

/// <summary>
/// Extensions de la classe <see cref="Object"/>
/// </summary>
public static class ObjectExtentions {

    #region Extensions publiques

    /// <summary>
    /// Retourne le <see cref="Type"/> de l'objet <paramref name="dynObject"/>
    /// </summary>
    /// <param name="dynObject">
    /// Objet dynamique à convertir.
    /// </param>
    /// <returns>
    /// <see cref="Type"/> du <paramref name="dynObject"/>
    /// </returns>
    /// <exception cref="InvalidOperationException" />
    public static Type FromDynamicToType(this object dynObject) {
        // Vérifie que l'object est bien dynamique.
        if (dynObject is not IDynamicMetaObjectProvider)
            throw new InvalidOperationException(CB_Extensions.ObjectExtension_FromDynamicType_InvalidOperation);

        // On récupère la lsite des proprietés associées.
        IDictionary<string, object> dictionary = (IDictionary<string, object>)dynObject;

        // On prépare le context d'execution.
        string assemblyName = Guid.NewGuid().ToString();
        // The assembly name is fixed and the type name carries a new Guid, so repeated calls each
        // build a new single-use assembly with distinct type names.
        AssemblyName name = new AssemblyName("DynamicAsm");
        // Run access does not allow the assembly to be unloaded, so each call keeps one more
        // assembly in memory.
        AssemblyBuilder asmBuilder = AssemblyBuilder.DefineDynamicAssembly(name, AssemblyBuilderAccess.Run);
        // The module takes the assembly name, never null here because the name was just set.
        ModuleBuilder module = asmBuilder.DefineDynamicModule(name.Name);
        // The type is public with no members other than the properties defined below.
        TypeBuilder typeBuilder = module.DefineType("dyn_" + assemblyName, TypeAttributes.Public);

        // On parcoure la liste des propriétés associées.
        foreach (var keyValue in dictionary) {
            // on définit la propriété
            typeBuilder.DefineProperty(keyValue.Key, PropertyAttributes.None, keyValue.Value?.GetType() ?? typeof(object), null);
        }

        // On retourne le résultat.
        return typeBuilder.CreateType();
    }
    /// <summary>
    /// Retourne la valeur de l'objet <paramref name="obj"/> obtenue par un <see cref="ObjectConverter{TValue}"/>
    /// </summary>
    /// <param name="obj">
    /// Objet à convertir.
    /// </param>
    /// <returns>
    /// Retourne la valeur de l'objet <paramref name="obj"/> obtenue par un <see cref="ObjectConverter{TValue}"/>
    /// </returns>
    /// <exception cref="ArgumentNullException" />
    public static dynamic ToRuntimeType(this object obj) {
        // Test l'objet dynamique.
        if (obj == null) {
            // Nothing follows this branch: a null input never reaches the reflection.
            throw new ArgumentNullException(nameof(obj));
        }

        // on récupère le type
        Type t = obj.GetType();

        // Vérifie que la classe soit public.
        if (!t.IsPublic)
            throw new InvalidModifierException(t, ObjectAccessModifiers.Public, nameof(ToRuntimeType));

        // On récupère le type cible à crée au runtime
        Type generic = typeof(ObjectConverter<>);

        // On crée une instence de la classe
        dynamic test = Activator.CreateInstance(generic.MakeGenericType(t), obj)!;

        // The constructor of ObjectConverter receives obj, and the dynamic call binds Value at
        // runtime. A missing Value throws RuntimeBinderException.
        return test == null ? null : test.Value;
    }

    /// <summary>
    /// Lève une <see cref="ArgumentNullException"/> si <paramref name="obj"/> est null.
    /// </summary>
    public static void ThrowIfNull<T>(this T obj, string paramName) where T : class {
        if (obj == null)
            throw new ArgumentNullException(paramName);
    }

    #endregion
}
