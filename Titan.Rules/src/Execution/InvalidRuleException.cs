using System;

namespace Titan.Rules.Execution {
	/// <summary>
	/// Thrown when a rule cannot be parsed or compiled.
	/// </summary>
	public class InvalidRuleException : Exception {
	}
}
