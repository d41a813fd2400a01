/*
 * Serializable ApplicationException subclass with no fields of its own, so its message and inner
 * exception are held only by the base class.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Infragistics.UltraChart.Shared.Exceptions
{
	[Serializable()]
	public class PathInvalidException : ApplicationException
	{
		/// <summary>
		/// Called during deserialization; the base class rebuilds its state from info.
		/// </summary>
		protected PathInvalidException(SerializationInfo info, StreamingContext context) : base(info, context){}
		public PathInvalidException() : base(){}
		public PathInvalidException(string message) : base(message){}
		public PathInvalidException(string message, Exception innerex) : base(message, innerex){}
	}
}
