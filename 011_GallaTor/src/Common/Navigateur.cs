/*
 * Opens a URI with whatever the system associates with it, by starting it through the shell. A
 * null URI returns null without starting anything. Win32Exception, ObjectDisposedException and
 * FileNotFoundException are reported through UserMessage.MessageException and also yield null.
 * Process.Start itself may return null when no new process is started.
 */
using System;
using System.Diagnostics;
using System.ComponentModel;
using GallaTor.UI.Core;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Common
{
    //http://stackoverflow.com/questions/2004616/how-do-i-open-file-with-associated-application

    /// <summary>
    /// Classe helper pour gérer l'ouverture d'URLs (en fonction du navigateur par défaut
    /// </summary>
    public static class Navigateur
    {
        public static Process OpenUrl(Uri url)
        {
            if (url == null)
            {
                return null;
            }

            // UseShellExecute must be true so the URL goes to the shell instead of being run as an
            // executable path.
            var psi = new ProcessStartInfo(url.ToString()) { UseShellExecute = true };

            try
            {
                return Process.Start(psi);
            }
            catch (Win32Exception ex)
            {
                UserMessage.MessageException(ex);
                return null;
            }
            catch (ObjectDisposedException ex)
            {
                UserMessage.MessageException(ex);
                return null;
            }
            catch (System.IO.FileNotFoundException ex)
            {
                UserMessage.MessageException(ex);
                return null;
            }
        }
    }
}
