/*
 * Defines an exception that carries a reason code and the full name of the assembly that created
 * it. Each constructor that does not take serialization data sets Reason and then calls
 * Initialize, which finds that assembly by walking the stack. GetObjectData saves both values, and
 * the protected constructors read them back. ToString appends both values to the standard
 * exception text.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
using System.Text;

namespace ObreRel.Data.Vesper
{
	[Serializable]
	public class VesperException : Exception
	{
		#region CONSTRUCTORS

		public VesperException()
		{
			Reason = VesperExceptionReason.Unknown;
			Initialize();
		}

		public VesperException(string message)
			: base(message)
		{
			Reason = VesperExceptionReason.Unknown;
			Initialize();
		}

		public VesperException(string message, Exception innerException)
			: base(message, innerException)
		{
			Reason = VesperExceptionReason.Unknown;
			Initialize();
		}

		protected VesperException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The saved "callingAssembly" value is read back.
			// Reason is read back when present; otherwise it stays Unknown.
			Reason = VesperExceptionReason.Unknown;
			if (info == null)
				throw new ArgumentNullException(Localizer.Get("ExceptionErrorArgumentInfoNull"), Localizer.Get("ExceptionErrorSerializationInfoNull"));
			// Scanning the entries first means data with no "reason" entry still deserializes,
			// leaving Unknown, because GetInt32 throws when the name is missing.
			foreach (SerializationEntry entry in info)
				if (entry.Name == "reason")
					Reason = (VesperExceptionReason)info.GetInt32("reason");
			CallingAssembly = info.GetString("callingAssembly");
		}

		public VesperException(VesperExceptionReason reason)
		{
			Reason = reason;
			Initialize();
		}

		public VesperException(string message, VesperExceptionReason reason)
			: base(message)
		{
			Reason = reason;
			Initialize();
		}

		public VesperException(string message, Exception innerException, VesperExceptionReason reason)
			: base(message, innerException)
		{
			Reason = reason;
			Initialize();
		}

		/// <summary>
		/// The reason argument wins, and any stored "reason" entry is ignored.
		/// </summary>
		protected VesperException(SerializationInfo info, StreamingContext context, VesperExceptionReason reason)
			: base(info, context)
		{
			Reason = VesperExceptionReason.Unknown;
			if (info == null)
				throw new ArgumentNullException(Localizer.Get("ExceptionErrorArgumentInfoNull"), Localizer.Get("ExceptionErrorSerializationInfoNull"));
			Reason = reason;
			CallingAssembly = info.GetString("callingAssembly");
		}

		#endregion

		#region PROPERTIES

		/// <summary>
		/// Only Initialize or deserialization assigns this value.
		/// </summary>
		public string CallingAssembly { get; private set; }

		/// <summary>
		/// Reason can be changed after construction, and GetObjectData saves whatever value it
		/// holds at that moment.
		/// </summary>
		public VesperExceptionReason Reason { get; set; }

		#endregion

		#region METHODS

		/// <summary>
		/// Records the assembly of the first stack frame outside this class, that is of the code
		/// that created the exception. If the lookup fails, localized text is stored instead.
		/// </summary>
		private void Initialize()
		{
			try
			{
				// The frames for Initialize and the constructors are declared in VesperException
				// and are skipped. A subclass constructor's frame is not skipped, so for a derived
				// exception the subclass's own assembly is recorded.
				foreach (StackFrame frame in new StackTrace().GetFrames())
					if (frame.GetMethod().DeclaringType != typeof(VesperException))
					{
						CallingAssembly = frame.GetMethod().DeclaringType.Assembly.FullName;
						break;
					}
			}
			catch (SecurityException)
			{
				CallingAssembly = Localizer.Get("ExceptionErrorPermissionDenied");
			}
			catch
			{
				CallingAssembly = Localizer.Get("ExceptionErrorInformationAccess");
			}
		}

		public override string ToString()
		{
			var result = new StringBuilder(128);
			result.Append(base.ToString());
			// The two extra lines are appended only when the base text is non-empty.
			if (result.Length > 0)
			{
				result.Append(Environment.NewLine + Environment.NewLine);
				result.Append(String.Concat("Reason : ", Reason, Environment.NewLine));
				result.Append("Assembly Name : " + CallingAssembly + Environment.NewLine);
			}
			return result.ToString();
		}

		[SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// CallingAssembly and Reason are stored.
			info.AddValue("callingAssembly", CallingAssembly);
			// The reason is stored as an int so the deserializing constructor can read it with
			// GetInt32.
			info.AddValue("reason", (int)Reason);
			base.GetObjectData(info, context);
		}

		#endregion
	}
}
