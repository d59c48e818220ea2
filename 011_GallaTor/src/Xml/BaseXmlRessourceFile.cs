#nullable enable

using System;
using System.IO;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;

using GallaTor.Extensions;


namespace GallaTor.Xml;


#pragma warning disable CA1515 // Consider making public types internal
public abstract class BaseXmlRessourceFile
#pragma warning restore CA1515 // Consider making public types internal
  {
  #region Constructeurs

  /// <summary>
  /// Chargement du fichier de paramètres.
  /// </summary>
  /// <exception cref="System.Xml.XmlException">
  /// Une erreur a été trouvé dans le fichier XML.
  /// </exception>
  protected BaseXmlRessourceFile(Assembly ass, string configRessourceName)
    {
    // Both arguments are required; a missing assembly or resource name throws rather than yielding
    // an empty document.
    if (ass == null) throw new ArgumentNullException(nameof(ass));
    if (configRessourceName == null) throw new ArgumentNullException(nameof(configRessourceName));

    // A missing resource is not an error: the document is reset to null instead, so subclasses
    // must cope with XmlDocument being null.
    Stream? stream = ass.GiveRessourceFile(configRessourceName);
    if (stream != null)
      {
      using StreamReader tr = new StreamReader(stream);
      if (tr != null)
        {
        // A malformed file throws XmlException out of the constructor.
        XmlDocument = XDocument.Load(tr);
        return;
        }
      }

    // Reached only when no stream was returned.
    ResetXmlDocument();
    }

  #endregion


  #region Methods

  /// <summary>
  /// Xml Document
  /// </summary>
  protected XDocument XmlDocument { get; private set; }


  /// <summary>
  /// Reset all the parameter file.
  /// </summary>
  protected void ResetXmlDocument()
    {
    XmlDocument = null!;
    }

  #endregion
  }
