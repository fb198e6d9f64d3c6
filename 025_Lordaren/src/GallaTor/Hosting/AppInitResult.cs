/*
 * Wraps a startup decision as an action plus an optional updater file, built through static
 * factories. The action constructor leaves the file null, while the file constructor sets the
 * action to RunUpdater.
 */
using System;
using System.IO.Abstractions;

namespace GallaTor.Hosting;

public sealed class AppInitResult
{
    public AppInitResult(AppInitAction action)
    {
        Action = action;
        Updater = null;
    }

    public AppInitResult(IFileInfo updater)
    {
        Action = AppInitAction.RunUpdater;
        Updater = updater;
    }

    public AppInitAction Action { get; init; }
    public IFileInfo? Updater { get; init; }

    /// <summary>
    /// Maps an integer 0–9 to the matching continue-loading variant; for example, 3 gives
    /// ContinueLoadingOpt3. Any other value, including negatives and 10, throws
    /// ArgumentOutOfRangeException.
    /// </summary>
    public static AppInitResult ContinueLoading(int path) => path switch
    {
        0 => new AppInitResult(AppInitAction.ContinueLoading),
        1 => new AppInitResult(AppInitAction.ContinueLoadingOpt1),
        2 => new AppInitResult(AppInitAction.ContinueLoadingOpt2),
        3 => new AppInitResult(AppInitAction.ContinueLoadingOpt3),
        4 => new AppInitResult(AppInitAction.ContinueLoadingOpt4),
        5 => new AppInitResult(AppInitAction.ContinueLoadingOpt5),
        6 => new AppInitResult(AppInitAction.ContinueLoadingOpt6),
        7 => new AppInitResult(AppInitAction.ContinueLoadingOpt7),
        8 => new AppInitResult(AppInitAction.ContinueLoadingOpt8),
        9 => new AppInitResult(AppInitAction.ContinueLoadingOpt9),
        _ => throw new ArgumentOutOfRangeException(nameof(path), "La valeur doit être comprise entre 0 et 9.")
    };

    /// <summary>
    /// Delegates to the file constructor, which stores the file without inspecting it.
    /// </summary>
    public static AppInitResult RunUpdater(IFileInfo updater)
    {
        return new AppInitResult(updater);
    }

    public static AppInitResult Exit()
    {
        return new AppInitResult(AppInitAction.Exit);
    }
}
