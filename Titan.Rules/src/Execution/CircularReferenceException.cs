using System;

namespace Titan.Rules.Execution {
	/// <summary>
	/// Thrown when binding a reference would make a slot depend on itself.
	/// </summary>
	public class CircularReferenceException : Exception {
	}
}
