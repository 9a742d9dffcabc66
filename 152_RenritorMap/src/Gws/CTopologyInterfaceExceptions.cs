/*
 * Defines seven serializable exception types for failures in the GWS interface, each deriving from
 * GwsInterfaceException. Each type has three constructors: one takes a message and an inner
 * exception, one takes a message only, and one takes no arguments. Each constructor forwards its
 * arguments unchanged to the matching base constructor, so the types differ only by name. Callers
 * can therefore catch GwsInterfaceException to handle all of them, or catch a single type.
 */
using System;
namespace Renritor.Map.Gws
{
	[Serializable]
	public class GwsFeatureSourceNotFoundForLayerException : GwsInterfaceException
	{
		/// <summary>
		/// Keeps the underlying cause available through InnerException when a lower-level failure
		/// is wrapped.
		/// </summary>
		public GwsFeatureSourceNotFoundForLayerException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsFeatureSourceNotFoundForLayerException(string message) : base(message)
		{
		}
		/// <summary>
		/// Relies on the base class's parameterless constructor for the default message.
		/// </summary>
		public GwsFeatureSourceNotFoundForLayerException()
		{
		}
	}
	[Serializable]
	public class GwsResourceNotFoundException : GwsInterfaceException
	{
		public GwsResourceNotFoundException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsResourceNotFoundException(string message) : base(message)
		{
		}
		public GwsResourceNotFoundException()
		{
		}
	}
	[Serializable]
	public class GwsSaveFailedException : GwsInterfaceException
	{
		public GwsSaveFailedException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsSaveFailedException(string message) : base(message)
		{
		}
		public GwsSaveFailedException()
		{
		}
	}
	/// <summary>
	/// Follows the same three-constructor pattern as the other types, so it can be raised with or
	/// without a wrapped cause.
	/// </summary>
	[Serializable]
	public class GwsDbConnectionLostException : GwsInterfaceException
	{
		public GwsDbConnectionLostException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsDbConnectionLostException(string message) : base(message)
		{
		}
		public GwsDbConnectionLostException()
		{
		}
	}
	[Serializable]
	public class GwsSetJobFailedException : GwsInterfaceException
	{
		public GwsSetJobFailedException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsSetJobFailedException(string message) : base(message)
		{
		}
		public GwsSetJobFailedException()
		{
		}
	}
	[Serializable]
	public class GwsRegenerateGraphicsFailedException : GwsInterfaceException
	{
		public GwsRegenerateGraphicsFailedException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsRegenerateGraphicsFailedException(string message) : base(message)
		{
		}
		public GwsRegenerateGraphicsFailedException()
		{
		}
	}
	[Serializable]
	public class GwsReadFidFailedException : GwsInterfaceException
	{
		public GwsReadFidFailedException(string message, Exception innerException) : base(message, innerException)
		{
		}
		public GwsReadFidFailedException(string message) : base(message)
		{
		}
		/// <summary>
		/// Like the other parameterless constructors, it sets nothing beyond what the base
		/// provides.
		/// </summary>
		public GwsReadFidFailedException()
		{
		}
	}
}
