/*
 * Exception subclass whose only constructor passes a message to Exception.
 */
namespace ClipperLib
{
	using System;

	#region Clipper-Directives-and-Exceptions
	internal class ClipperException : Exception
	{
		public ClipperException(string description) : base(description) { }
	}

	#endregion
}
