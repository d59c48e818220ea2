using System.Net;
using System.Text.Json.Serialization;

namespace GallaTor.Domain.Primitives
{
  /// <summary>
  /// Définit une erreur de traitement avec catégorie, code et message.
  /// </summary>
  [JsonConverter(typeof(ErrorJsonConverter))]
  public class Erreur : IEquatable<Erreur>
  {
    /// <summary>
    /// Constructeur.
    /// </summary>
    /// <param name="category">Un <see cref="ErrorCategory"/>.</param>
    /// <param name="code">Un code de traitement sous la forme « Domaine.NomErreur ».</param>
    /// <param name="message">Un <see cref="string"/> retourné par l’erreur.</param>
    /// <param name="propertyName">Un <see cref="string"/> indiquée si l’erreur porte sur une propriété de la classe.</param>
    /// <param name="httpStatusCode">Le code de statut HTTP associé à l’erreur.</param>
    internal Erreur(ErrorCategory category, string code, string message, string propertyName, HttpStatusCode httpStatusCode)
    {
      Category = category;
      Code = code;
      Message = message;
      PropertyName = propertyName;
      HttpStatusCode = httpStatusCode;
    }

    #region Constantes publiques

    /// <summary>
    /// Représente l’erreur « pas d’erreur ».
    /// </summary>
    public static readonly Erreur None = new(ErrorCategory.Undefinied, string.Empty, string.Empty, string.Empty, HttpStatusCode.BadRequest);

    /// <summary>
    /// Représente l’erreur « résultat NULL »
    /// </summary>
    public static readonly Erreur NullValue = new(ErrorCategory.Undefinied, "Error.NullValue", "La valeur de résultat spécifiée est nulle.", string.Empty, HttpStatusCode.BadRequest);

    #endregion Constantes pubkliques

    #region Propriétés

    /// <summary>
    /// Retourne la catégorie de l’erreur.
    /// </summary>
    public ErrorCategory Category { get; init; }

    /// <summary>
    /// Retourne le code Code Erreur
    /// </summary>
    public string Code { get; init; }

    /// <summary>
    /// Retourne le Description de l’erreur.
    /// </summary>
    public string Message { get; init; }

    /// <summary>
    /// Le nom de la propriété limitée à l’erreur
    /// </summary>
    public string PropertyName { get; init; }

    /// <summary>
    /// Retourne le code de statut HTTP associé à l’erreur.
    /// </summary>
    public HttpStatusCode HttpStatusCode { get; init; }

    #endregion Propriétés

    #region Operateurs

    /// <summary>
    /// Convertit l’erreur en son code.
    /// </summary>
    /// <param name="error">L’erreur à convertir.</param>
    public static implicit operator string(Erreur error)
    {
      // A null error throws a NullReferenceException here.
      return error.Code;
    }

    public static bool operator ==(Erreur? a, Erreur? b)
    {
      if (a is null && b is null)
      {
        return true;
      }

      if (a is null || b is null)
      {
        return false;
      }

      return a.Equals(b);
    }

    public static bool operator !=(Erreur? a, Erreur? b)
    {
      return !(a == b);
    }

    #endregion Operateurs

    #region Méthodes publiques

    /// <summary>
    /// Méthode générique pour créer une « erreur d’application » facilement.
    /// Le paramètre code doit être unique et suivre la convention suivante :
    /// Entité.NomErreur pour une erreur sur une entité
    /// ou
    /// Erreur.ValidationError pour un type d’erreur séparé (pour des saisies par exemple).
    /// Crée donc une erreur d’entité avec l’erreur Verb.Created.
    /// </summary>
    /// <param name="code">Le code de l’erreur.</param>
    /// <param name="message">Description.</param>
    public static Erreur CreateAppError(string code, string message)
    {
      return new Erreur(ErrorCategory.AppError, code, message, string.Empty, HttpStatusCode.BadRequest);
    }

    /// <summary>
    /// Méthode générique pour créer une « erreur d’application » facilement.
    /// Le paramètre code doit être unique et suivre la convention suivante :
    /// Entité.NomErreur pour une erreur sur une entité
    /// ou
    /// Erreur.ValidationError pour un type d’erreur séparé (pour des saisies par exemple).
    /// Crée donc une erreur d’entité avec l’erreur Verb.Created.
    /// </summary>
    /// <param name="code">Le code de l’erreur.</param>
    /// <param name="message">Description.</param>
    /// <param name="httpStatusCode">Le code de statut HTTP associé à l’erreur.</param>
    public static Erreur CreateAppError(string code, string message, HttpStatusCode httpStatusCode)
    {
      return new Erreur(ErrorCategory.AppError, code, message, string.Empty, httpStatusCode);
    }

    /// <summary>
    /// Méthode générique pour créer une « erreur de validation » facilement.
    /// </summary>
    /// <param name="propertyName">Nom de la propriété/champ en erreur.</param>
    /// <param name="message">Description.</param>
    public static Erreur CreateValidationError(string propertyName, string message)
    {
      return new Erreur(ErrorCategory.ValidationError, "Error.ValidationError", message, propertyName, HttpStatusCode.BadRequest);
    }

    /// <summary>
    /// Compare les erreurs entre elles par rapport à leur type et à leur code.
    /// </summary>
    public bool Equals(Erreur? other)
    {


      if (other is null)
      {
        return false;
      }

      if (other.GetType() != this.GetType())
      {
        // Exact runtime types must match, so a subclass instance never equals a base Erreur with
        // the same code.
        return false;
      }

      var that = other as Erreur;

      if (that is not null)
      {
        // Only the code is compared. Message, category, property name and status are ignored, so
        // all validation errors share "Error.ValidationError" and are equal.
        return that.Code == this.Code;
      }
      else
      {
        return false;
      }
    }

    public override bool Equals(object? obj) => Equals(obj as Erreur);

    // On doit aussi surcharger GetHashCode comme on surcharge Equals
    public override int GetHashCode()
    {
      // Hashes the same two parts that Equals compares, keeping equal errors in the same hash
      // bucket.
      return HashCode.Combine(GetType(), Code);
    }

    #endregion Méthodes publiques

    #region Surcharges de Object

    /// <summary>
    /// Retourne la description d’erreur.
    /// </summary>
    public override string ToString()
    {
      string s;

      // The NullValue constant uses Undefinied, so it prints the undefined text, not the NullValue
      // branch.
      switch (Category)
      {
        case ErrorCategory.Undefinied:
          s = "Erreur non définie.";
          break;

        case ErrorCategory.NullValue:
          s = "Erreur : Résultat NULL.";
          break;

        case ErrorCategory.AppError:
          s = $"{Code} [{(int)HttpStatusCode}] : {Message}";
          break;

        case ErrorCategory.ValidationError:
          s = $"{Code} [{(int)HttpStatusCode}] : {PropertyName} => {Message}";
          break;

        default:
          s = "## Category not recognized ##";
          break;
      }
      return s;
    }

    #endregion Surcharges de Object
  }
}
