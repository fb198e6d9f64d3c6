/*
 * Enumerates startup outcomes: ten numbered continue-loading variants valued 0 through 9, running
 * an updater (10), or exiting (99).
 */
namespace GallaTor.Hosting;

public enum AppInitAction
{
    ContinueLoading    = 0,
    ContinueLoadingOpt1 = 1,
    ContinueLoadingOpt2 = 2,
    ContinueLoadingOpt3 = 3,
    ContinueLoadingOpt4 = 4,
    ContinueLoadingOpt5 = 5,
    ContinueLoadingOpt6 = 6,
    ContinueLoadingOpt7 = 7,
    ContinueLoadingOpt8 = 8,
    ContinueLoadingOpt9 = 9,
    RunUpdater         = 10,
    Exit               = 99
}
