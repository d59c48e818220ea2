using System.Reflection;

namespace GallaTor.Extensions
{
  /// <summary>
  /// Propose des méthodes utilitaires pour les types.
  /// </summary>
  public static class TypeExtensions
  {
    /// <summary>
    /// Création d’une instance d’une classe à partir du type défini.
    /// </summary>
    public static object CreateInstance(this Type ty)
    {
      if (ty != null)
      {
        return ty.CreateInstance(BindingFlags.Default);
      }
      else
      {
        throw new ArgumentNullException(nameof(ty));
      }
    }

    /// <summary>
    /// Création d’une instance d’une classe à partir du type défini.
    /// </summary>
    public static object CreateInstance(this Type ty, BindingFlags bindingAttr)
    {
      if (ty == null)
      {
        throw new ArgumentNullException(nameof(ty));
      }
      string typeName = ty.FullName ?? "UnkownType";
      try
      {
        MethodInfo? myMethod = ty.GetMethod("NewInstance");
        // A public method named NewInstance, when present, replaces the constructor and is invoked
        // with no arguments. Any overload with that name makes GetMethod throw, and that exception
        // is wrapped.
        object objetReflete = myMethod == null ? Activator.CreateInstance(ty, bindingAttr, null, null, null)! : myMethod.Invoke(ty, null)!;
        // Every listed failure is rethrown as a TypeLoadException naming the type, with the cause
        // as inner exception.
        return objetReflete == null
          ? throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName))
          : objetReflete;
      }
      catch (System.Runtime.InteropServices.InvalidComObjectException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (System.Runtime.InteropServices.COMException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (MissingMethodException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (NotSupportedException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (TypeLoadException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (TargetInvocationException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (ArgumentNullException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (MemberAccessException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (ArgumentException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
    }

    /// <summary>
    /// Création d’une instance d’une classe à partir du type et des arguments défini.
    /// </summary>
    public static object CreateInstance(this Type ty, params object[] args)
    {
      if (ty != null)
      {
        return ty.CreateInstance(BindingFlags.Default, args);
      }
      else
      {
        throw new ArgumentNullException(nameof(ty));
      }
    }

    /// <summary>
    /// Création d’une instance d’une classe à partir du type et des arguments défini.
    /// </summary>
    public static object CreateInstance(this Type ty, BindingFlags bindingAttr, params object[] args)
    {
      ArgumentNullException.ThrowIfNull(ty);
      string typeName = ty.FullName ?? "UnkownType";
      try
      {
        MethodInfo? myMethod = ty.GetMethod("NewInstance");
        // Same as the parameterless version, but the arguments go either to NewInstance or to the
        // matching constructor.
        object? objetReflete = myMethod == null ? Activator.CreateInstance(ty, bindingAttr, null, args, null) : myMethod.Invoke(ty, args);
        return objetReflete == null
          ? throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName))
          : objetReflete;
      }
      catch (System.Runtime.InteropServices.InvalidComObjectException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (System.Runtime.InteropServices.COMException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (MissingMethodException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (NotSupportedException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (TypeLoadException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (TargetInvocationException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (ArgumentNullException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (MemberAccessException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
      catch (ArgumentException e)
      {
        throw new TypeLoadException(CB_Extensions.CreateInstance_TypeLoadException.ToFormatInvariant(typeName), e);
      }
    }

    /// <summary>
    /// Vérifie si le type défini est une sous-classe du type mentionné.
    /// </summary>
    public static bool IsSubClassOfType(this Type typeToTest, Type baseToCompare)
    {
      if (typeToTest == null)
      {
        throw new ArgumentNullException(nameof(typeToTest));
      }
      if (baseToCompare == null)
      {
        throw new ArgumentNullException(nameof(baseToCompare));
      }
      // Non-generic bases use IsSubclassOf, which is false for the type itself. The generic path
      // compares open definitions and returns true for the type itself.
      if (!baseToCompare.IsGenericType)
      {
        return typeToTest.IsSubclassOf(baseToCompare);
      }
      bool bStop = false;
      while (!bStop)
      {
        Type? typeReflexive = typeToTest.IsGenericType ? typeToTest.GetGenericTypeDefinition() : typeToTest;
        if (typeReflexive == baseToCompare.GetGenericTypeDefinition())
        {
          return true;
        }
        if (typeToTest.BaseType == null)
        {
          bStop = true;
        }
        else
        {
          typeToTest = typeToTest.BaseType;
        }
      }
      return false;
    }

    /// <summary>
    /// Teste si un type C# est du même type ou est une sous classe d’un type de la classe générique fournie.
    /// </summary>
    public static bool IsTypeOf<T>(this Type type)
    {
      Type t = typeof(T);
      // For interfaces, only interfaces the type implements count, so an interface type passed in
      // is not matched by itself.
      return !t.IsInterface ? t.IsAssignableFrom(type) : type.GetInterfaces().Contains(t);
    }

    /// <summary>
    /// Determine whether the type is a raw subclass of a generic type.
    /// </summary>
    /// <param name="generic">The generic super class type.</param>
    /// <param name="toCheck">The type to check.</param>
    /// <returns>
    ///   <c>true</c> if [is sub class of raw generic] [the specified generic]; otherwise, <c>false</c>.
    /// </returns>
    public static bool IsSubClassOfRawGeneric(this Type generic, Type toCheck)
    {
      Type? cur = toCheck;
      // Walks up the base chain only, so generic interfaces are never matched; the type itself
      // counts.
      while (cur != null && cur != typeof(object))
      {
        Type? checkType = cur.IsGenericType ? cur.GetGenericTypeDefinition() : cur;
        if (generic == checkType)
        {
          return true;
        }
        cur = cur.BaseType;
      }
      return false;
    }
  }
}
