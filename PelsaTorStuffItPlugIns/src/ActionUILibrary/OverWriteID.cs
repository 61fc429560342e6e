/*
 * Declares three internal choices, each fixed explicitly to an integer 0 through 2.
 */
namespace PelsaTor.StuffItPlugIns.ActionUILibrary
{
	internal enum OverWriteID
	{
		overwriteall = 0,
		dontoverwriteall = 1,
		askAgain = 2,
	}
}
