using System;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Core;

public abstract class DisposableObject : IDisposable
{
    #region Disposal

    // Pour détecter les appels redondants
    private bool _disposedValue;

    // We'll create a new Dispose method. It'll indicate whether it's disposing or finalizing, but the Dispose(Disposing As Boolean) will do the actual work.
    // Because we don't want the runtime finalizing the object after we've disposed it, we'll call GC.SuppressFinalize right here.
    public void Dispose()
    {
        // Do not change this code. Put the cleanup code in the Dispose(Boolean) method
        Dispose(true);
        GC.SuppressFinalize(this);
    }

    protected virtual void Dispose([SuppressMessage("Style", "IDE0060:Supprimer le paramètre inutilisé", Justification = "<En attente>")] bool disposing)
    {
        if (!_disposedValue)
        {
            _disposedValue = true;
        }
    }
    #endregion
}
