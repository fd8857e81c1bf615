using System;

namespace Titan.Rules.Execution {
	/// <summary>
	/// Thrown when the virtual machine meets an instruction or a value it cannot handle.
	/// </summary>
	public class EvaluationException : Exception {
	}
}
