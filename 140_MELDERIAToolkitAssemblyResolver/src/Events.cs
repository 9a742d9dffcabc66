/*
 * Event payloads whose message is formatted once with String.Format at construction; the error
 * variant also carries the exception.
 */
using System;

namespace MELDERIA.Toolkit.AssemblyResolver
{
	public class LogEventArgs
	{
		public LogEventArgs(string message, params object[] args)
		{
			Message = String.Format(message, args);
		}

		public string Message { get; }
	}

	public class LogErrorEventArgs : LogEventArgs
	{
		public LogErrorEventArgs(string message, Exception exception, params object[] args) : base(message, args)
		{
			Exception = exception;
		}

		public Exception Exception { get; }
	}
}
