namespace GallaTor.Hosting;

using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;
using System.IO.Abstractions;

/// <summary>
/// This base background service (an <see cref="BackgroundService"/>) is usually used for Kubernetes services, allowing
/// a readiness and a startup probe to assess that our service is up and healthy.
/// This implies that you should test that the <see cref="IFileSystem"/> service is reachable and is working well
/// in your own implementation of <see cref="BaseBackgroundService"/>.
/// </summary>
public abstract partial class BaseBackgroundService : BackgroundService
{
    /// <summary>
    /// To allow <see cref="BaseBackgroundService"/> usages inner tests using the 
    /// <see cref="ExecuteBackgroundTaskAsync"/> method, we need to track the latest progress time
    /// </summary>
    protected static class WorkerStatus
    {
        /// <summary>
        /// Records the time only; -1 marks progress with no counted value.
        /// </summary>
        public static void ReportProgress() => ReportProgress(-1);

        public static void ReportProgress(long value)
        {
            s_LastProgress = DateTime.UtcNow;
            LastProgressValue = value;
        }

        /// <summary>
        /// Compares against the shared static timestamp, so every BaseBackgroundService in the
        /// process shares one progress clock.
        /// </summary>
        public static bool CheckProgress(int maxWorkerIdleness)
        {
            var idleTime = DateTime.UtcNow - s_LastProgress;

            // With maxWorkerIdleness 60, progress 59 s ago passes and 61 s ago fails; zero or
            // negative fails almost always.
            return idleTime <= TimeSpan.FromSeconds(maxWorkerIdleness);
        }

        /// <summary>
        /// Starts at load time, so a worker gets one full idleness window before its first report
        /// counts as missing.
        /// </summary>
        private static DateTime s_LastProgress = DateTime.UtcNow;

        public static long LastProgressValue { get; private set; } = -1;
    }
    private readonly bool _runHeartbeat;
    private readonly int _maxWorkerIdleness;

    /// <summary>
    /// Initializes a new instance of the <see cref="BaseBackgroundService"/> class.
    /// </summary>
    /// <param name="serviceProvider">The service provider.</param>
    /// <param name="runHeartbeat">Indicates whether the heartbeat should be run or not.</param>
    /// <param name="maxWorkerIdleness">The maximum worker idleness.</param>
    protected BaseBackgroundService(
        IServiceProvider serviceProvider,
        bool runHeartbeat,
        int maxWorkerIdleness)
    {
        _runHeartbeat = runHeartbeat;
        _maxWorkerIdleness = maxWorkerIdleness;

        ServiceProvider = serviceProvider
            ?? throw new ArgumentNullException(nameof(serviceProvider));
    }

    /// <summary>
    /// Gets the service provider.
    /// </summary>
    /// <value>
    /// The service provider.
    /// </value>
    public IServiceProvider ServiceProvider { get; }

    /// <summary>
    /// Executes the asynchronous.
    /// </summary>
    /// <param name="stoppingToken">The stopping token.</param>
    protected sealed override async Task ExecuteAsync(CancellationToken stoppingToken)
    {
        if (_runHeartbeat)
        {
            var tasks = new Task[]
            {
                // Tâche principale
                ExecuteBackgroundTaskAsync(stoppingToken),
                // Écrit le fichier 'healthy' toutes les 15 secondes si un progrès 
                // est constaté sur la tache principale.
                RunHeartbeatAsync(_maxWorkerIdleness, stoppingToken)
            };

            // Completes only when both tasks end; the heartbeat runs until the token is cancelled,
            // so an early finish of the main task does not end this method.
            await Task.WhenAll([.. tasks]);
        }
        else
        {
            // Without a heartbeat no health file is ever written.
            await ExecuteBackgroundTaskAsync(stoppingToken);
        }
    }

    /// <summary>
    /// Executes the background task.
    /// </summary>
    /// <param name="stoppingToken">The stopping token.</param>
    protected abstract Task ExecuteBackgroundTaskAsync(CancellationToken stoppingToken);

    /// <summary>
    /// Runs the heartbeat.
    /// </summary>
    /// <param name="maxWorkerIdleness">The maximum worker idleness.</param>
    /// <param name="stoppingToken">The stopping token.</param>
    private async Task RunHeartbeatAsync(
        int maxWorkerIdleness, CancellationToken stoppingToken)
    {
        var logger = ServiceProvider
            .GetRequiredService<ILoggerFactory>()
            .CreateLogger<BaseBackgroundService>();
        var fileSystem = ServiceProvider.GetRequiredService<IFileSystem>();

        var healthFilePath = fileSystem.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "healthy");
        // Holds the time of the last successful check, reported in the warning when progress
        // stops.
        var lastProgressUtcTime = DateTime.UtcNow;

        using var timer = new PeriodicTimer(TimeSpan.FromSeconds(15));

        // The tick throws OperationCanceledException on shutdown, which ends the loop; it sits
        // outside the try so the catch does not swallow it.
        while (!stoppingToken.IsCancellationRequested && await timer.WaitForNextTickAsync(stoppingToken))
        {
            try
            {
                // Vérifier si le worker a fait des progrès récemment
                if (!WorkerStatus.CheckProgress(maxWorkerIdleness))
                {
                    var lastProgressLocalTime = lastProgressUtcTime.ToLocalTime().ToString("o");

                    LogWarning_HeartbeatNoProgress(logger, maxWorkerIdleness, lastProgressLocalTime);

                    // Skipping the write lets the health file age, so a probe reading its age or
                    // content can see the worker as stalled; the loop keeps running and recovers
                    // once progress resumes.
                    continue;
                }

                // Progrès détecté - mise à jour du fichier healthy
                lastProgressUtcTime = DateTime.UtcNow;
                await fileSystem.File.WriteAllTextAsync(healthFilePath, lastProgressUtcTime.ToString("o"), stoppingToken);
            }
            catch (Exception ex)
            {
                LogError_HeartbeatException(logger, ex);
            }
        }
    }

    // Loggeurs source-generated (AOT-compatible)
    [LoggerMessage(Level = LogLevel.Warning,
        Message = "HEARTBEAT - La tâche principale n'a pas fait de progrès depuis plus de {maxWorkerIdleness} secondes ({lastProgressLocalTime}). " +
                 "Le heartbeat s'arrête.")]
    static partial void LogWarning_HeartbeatNoProgress(
        ILogger logger, int maxWorkerIdleness, string lastProgressLocalTime);

    [LoggerMessage(Level = LogLevel.Error,
        Message = "HEARTBEAT - Une erreur s'est produite lors de la mise à jour du fichier 'healthy'.")]
    static partial void LogError_HeartbeatException(
        ILogger logger, Exception ex);
}
