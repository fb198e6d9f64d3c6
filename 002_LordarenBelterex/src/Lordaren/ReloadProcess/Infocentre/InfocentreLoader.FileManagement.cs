/*
 * Keeps the dump-file state used by the batch reload mode: the writer, its path and a flag that
 * marks it for deletion. Dispose releases that state once, and later calls do nothing.
 */
using System.IO;
using System.IO.Abstractions;

using Microsoft.Extensions.Logging;

namespace Lordaren.ReloadProcess.Infocentre;

public sealed partial class InfocentreLoader
{
    #region Fichier de lot
    private readonly IFileSystem _fileSystem;
    private StreamWriter? _lotFile;
    private string? _lotFileName;
    private bool _lotFileCorrupted;
    private bool _disposedValue;
    #endregion

    #region Dispose

    private void Dispose(bool disposing)
    {
        if (!_disposedValue)
        {
            if (disposing)
            {
                FreeDumpFile();
            }

            _disposedValue = true;
        }
    }

    #endregion

}
