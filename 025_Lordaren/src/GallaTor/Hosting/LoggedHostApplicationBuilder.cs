/*
 * Immutable pairing of a HostApplicationBuilder with the logger factory used during setup, so the
 * fluent setup extensions can pass both along as one value.
 */
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;

using System;

namespace GallaTor.Hosting
{
    public sealed class LoggedHostApplicationBuilder : ILoggedApplicationBuilder<HostApplicationBuilder, ILoggerFactory>
    {
        /// <summary>
        /// Both arguments are required; a null one throws at construction.
        /// </summary>
        public LoggedHostApplicationBuilder(HostApplicationBuilder builder, ILoggerFactory loggerFactory)
        {
            ApplicationBuilder = builder ?? throw new ArgumentNullException(nameof(builder));
            LoggerFactory = loggerFactory ?? throw new ArgumentNullException(nameof(loggerFactory));
        }

        public HostApplicationBuilder ApplicationBuilder { get; init; }
        public ILoggerFactory LoggerFactory { get; init; }
    }
}
