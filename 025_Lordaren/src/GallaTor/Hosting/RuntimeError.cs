/*
 * Describes an error met at runtime as a title, a short message, a detailed message and the list
 * of underlying Error values; instances come from FromError or a subclass.
 */
using GallaTor.Domain.Primitives;

using System;
using System.Collections.Generic;

namespace GallaTor.Hosting
{
    public class RuntimeError
    {
        readonly string _title;
        readonly string _message;

        readonly List<Error> _errors;

        readonly string _detailledMessage;

        protected RuntimeError(string title, string message, string detailledMessage, List<Error> errors)
        {
            _title = title;
            _message = message;
            _errors = errors;
            _detailledMessage = detailledMessage;
        }

        public string Title
        {
            get { return _title; }
        }

        public string Message
        {
            get { return _message; }
        }

        public string DetailledMessage
        {
            get { return _detailledMessage; }
        }

        public List<Error> Errors
        {
            get { return _errors; }
        }

        /// <summary>
        /// Wraps a single Error: its Code becomes the title, its Message the message, its
        /// ToString() the detailed text, and the list holds just that error.
        /// </summary>
        public static RuntimeError FromError(Error error)
        {
            ArgumentNullException.ThrowIfNull(error, nameof(error));

            List<Error> errors = [error];

            return new RuntimeError(error.Code, error.Message, error.ToString(), errors);
        }
    }
}
