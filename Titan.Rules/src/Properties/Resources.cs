/*
 * Fixed English exception messages for null arguments and for an item added twice.
 */
namespace Titan.Rules.Properties {
	/// <summary>
	/// Exception messages.
	/// </summary>
	internal static class Resources {
		internal const string ExArgumentNull = "Value cannot be null.";
		internal const string ExArgumentAlreadyAdded = "The item has already been added.";
	}
}
