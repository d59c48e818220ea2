using System;
using System.Diagnostics;
using System.Reflection;
using System.IO.Abstractions;
using GallaTor.Extensions;
using System.IO;
using System.Collections.Generic;

namespace GallaTor.Extensions
{
    /// <remarks>
    /// Implantation de la méthode <see cref="GetErrorLocation(Exception)"/> provenant de l'article sp <see href="https://stackoverflow.com/questions/4506472/how-to-get-where-an-exception-was-thrown-in-c-sharp"/>
    /// </remarks>
    /// <summary>
    /// Extensions de la classe <see cref="Exception"/>
    /// </summary>
    public static class ExceptionExtensions
    {

        #region Extensions publiques

        /// <summary>
        /// Retourne le nom du fichier .cs du projet, la méthode initiale, les paramètres associés et la numéro de ligne où l'excpetion a été levée.
        /// </summary>
        /// <param name="ex">
        /// Exception courante.
        /// </param>
        /// <returns>
        /// Retourne le nom du fichier .cs du projet, la méthode initiale, les paramètres associés et la numéro de ligne où l'excpetion a été levée.
        /// </returns>
        /// <exception cref="ArgumentException" />
        public static string GetErrorLocation(this Exception ex)
        {

            // On instencie la classe Trace avec la trace de pile.
            StackTrace stackTrace = new StackTrace(ex, true);
            // This stays null when no frame passes the visibility filter or when the exception
            // carries no frames, and the unknown-location message is then returned.
            StackFrame firstVisibleFrame = null;

            // On parcoure la pile d'appel.
            foreach (StackFrame stackFrame in stackTrace.GetFrames())
            {
                // On récupère la méthode courante.
                MethodBase method = stackFrame.GetMethod();

                // Test la visibilité de la méthode
                if (ShowInStackTrace(method))
                {
                    // On sauvegarde la position du stackTrace pour la méthode en cours
                    firstVisibleFrame = stackFrame;
                    // On quitte le for each
                    break;
                }
            }

            // Vérifie que la méthode existe bien.
            if (firstVisibleFrame == null)
            {
                // On retourne un message d'erreur par défaut.
                return CB_Extensions.GetErrorLocation_UnknownMessage;
            }

            // On stocke le nom des paramètres de la méthode initiale
            string parameters = string.Empty;

            //On récupère la méthode courante.
            MethodBase callerMethod = firstVisibleFrame.GetMethod();

            // On vérifie que la méthode existe bien
            if (callerMethod != null)
            {
                // On récupère la liste des paramètres.
                ParameterInfo[] parametersInfo = callerMethod.GetParameters();

                // Vérifie le nombre de paramètres.
                if (parametersInfo.Length > 0)
                {

                    // On stocke les paramètres
                    List<string> lstParams = new List<string>();

                    // On parcoure la liste des paramètres.
                    foreach (ParameterInfo param in parametersInfo)
                    {
                        // Vérifie que le paramètre existe bien et qu'il possède un nom
                        if (param != null && !string.IsNullOrEmpty(param.Name))
                        {
                            // On stocke le nom du paramètre
                            lstParams.Add(param.Name);
                        }
                    }

                    // On transforme la liste des paramètres en une seul string.
                    parameters = string.Join(", ", lstParams);
                }
            }

            // Récupère le nom de la class en cours.
            string className = callerMethod?.DeclaringType?.FullName is { Length: > 0 } fullName ? fullName : "UnkownType";

            // Récupère le nom de la méthode en cours.
            string methodName = callerMethod?.Name ?? "UnkonwMethod";

            // On récupère le chemin complet du fichier .cs.
            string filePath = firstVisibleFrame.GetFileName();

            // On vérifie que le chemin du fichier n'est pas vide.
            if (!string.IsNullOrEmpty(filePath))
            {
                // On récupère le nom du fichier .cs.
                IFileSystem fs = new FileSystem();
                // A new physical FileSystem is built here and is not injected. The path only comes
                // from debug symbols, and only its file name is kept.
                IFileInfo infos = fs.FileInfo.New(filePath);
                // Name keeps the last segment only, so the full path of the source file never
                // appears in the message.
                filePath = infos.Name;
            }
            else
            {
                // On set une valeur par défaut.
                filePath = "UnknowFile";
            }

            // On retourne le message final
            return StringExtensions.ToFormatInvariant(CB_Extensions.GetErrorLocation_Message, className, methodName, parameters.ToString(), filePath, firstVisibleFrame.GetFileLineNumber());

        }

        #endregion

        #region Méthodes privées

        /// <summary>
        /// This decides whether a frame is reported. Frames are skipped when the method is null, is
        /// marked AggressiveInlining, or when it or its declaring type carries StackTraceHidden.
        /// </summary>
        private static bool ShowInStackTrace(MethodBase? mb)
        {
            // GetMethod can return null for some frames, and such frames are treated as not
            // visible.
            if (mb == null)
                return false;

            // On ignore certains appels.
            if ((mb.MethodImplementationFlags & MethodImplAttributes.AggressiveInlining) != 0)
                return false;

            // Vérifie si la méthode possède l'attribut StackTraceHidden
            if (IsDefinedSafe(mb, typeof(StackTraceHiddenAttribute), inherit: false))
                return false;

            // Vérifie si la classe en cours possède l'attribut StackTraceHidden
            var declaringType = mb.DeclaringType;
            // The attribute is checked on the declaring type as well, so every method of a hidden
            // class is skipped. Global methods have no declaring type and skip this check.
            if (declaringType != null && IsDefinedSafe(declaringType, typeof(StackTraceHiddenAttribute), inherit: false))
                return false;

            // The first method that reaches this point becomes the frame reported by
            // GetErrorLocation.
            return true;
        }

        /// <summary>
        /// This wraps IsDefined so that a reflection failure, for example on an unloadable
        /// attribute type, never escapes from error reporting.
        /// </summary>
        private static bool IsDefinedSafe(MemberInfo memberInfo, Type attributeType, bool inherit)
        {
            // Any exception maps to false, so a frame whose attributes cannot be read still counts
            // as visible.
            try
            {
                // Ne dépend pas de metadata public (plus fiable)
                return memberInfo.IsDefined(attributeType, inherit);
            }
            catch
            {
                // fallback robuste : si IsDefined plante, on considère "pas caché"
                return false;
            }
        }

        #endregion
    }
}
