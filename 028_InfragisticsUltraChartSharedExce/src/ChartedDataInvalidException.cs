/*
 * Declares a serializable exception derived from ApplicationException; each constructor passes its
 * arguments unchanged to the base class.
 */
using System;
using System.Security.Permissions;
using System.Runtime.Serialization;

namespace Infragistics.UltraChart.Shared.Exceptions
{
	[Serializable()]
	public class ChartedDataInvalidException : ApplicationException
	{
		/// <summary>
		/// The runtime calls this when deserializing; the base class restores the message and inner
		/// exception from info.
		/// </summary>
		protected ChartedDataInvalidException(SerializationInfo info, StreamingContext context) : base(info, context){}
		public ChartedDataInvalidException() : base(){}
		public ChartedDataInvalidException(string message) : base(message){}
		public ChartedDataInvalidException(string message, Exception innerex) : base(message, innerex){}
	}
}
