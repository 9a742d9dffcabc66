/*
 * Defines the exception type the matrix code throws on shape or state errors; every constructor
 * forwards its message, parameters and inner exception to RenritorException.
 */
using System;
using Renritor.Exception;

namespace Renritor.Modules.Survey.PointCalculation.Exceptions
{
	public class MatrixException : RenritorException
	{
		public MatrixException(string message, string[] parameters)
		 : base(message, parameters)
		{
		}

		public MatrixException(string message, System.Exception innerException, string[] parameters)
		 : base(message, innerException, parameters)
		{
		}

		public MatrixException(string message)
		 : base(message)
		{
		}

		/// <summary>
		/// Builds the message from a null-terminated signed-byte string, read up to the first zero
		/// byte.
		/// </summary>
		public unsafe MatrixException(sbyte* message)
		 : base(new string(message))
		{
		}

		public MatrixException()
		 : base()
		{
		}
	}
}
