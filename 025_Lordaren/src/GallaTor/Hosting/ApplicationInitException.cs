using System;
using System.Diagnostics;

namespace GallaTor.Hosting
{
    /// <summary>Permet d'enregistrer une exception non contrôlée à l'initialisation du programme.</summary>
    public sealed class ApplicationInitException : ApplicationException
    {
        /// <summary>
        /// The constructor is private, so instances are only created through the Throw helpers.
        /// </summary>
        private ApplicationInitException(string message, Exception innerException)
            : base(message, innerException)
        {

        }

        /// <summary>Lance une nouvelle exception typée</summary>
        /// <param name="message">Message de l'exception</param>
        [StackTraceHidden]
        public static void Throw(string message)
        {
            throw new ApplicationInitException(message, null);
        }

        /// <summary>Lance une nouvelle exception typée</summary>
        /// <param name="message">Message de l'exception</param>
        /// <param name="innerException">Exception interne</param>
        [StackTraceHidden]
        public static void Throw(string message, Exception innerException)
        {
            throw new ApplicationInitException(message, innerException);
        }

        /// <summary>
        /// StackTraceHidden keeps these helpers out of the reported stack trace, so the trace ends
        /// at the caller.
        /// </summary>
        [StackTraceHidden]
        public static void Throw(RuntimeError runtimeError, string phase)
        {
            // The message includes the phase name and the full DetailledMessage of the runtime
            // error.
            string message = $"Une erreur s'est produite à l'initialisation du programme dans la phase '{phase}'.\n\n{runtimeError.DetailledMessage}";
            throw new ApplicationInitException(message, null);
        }
    }
}
