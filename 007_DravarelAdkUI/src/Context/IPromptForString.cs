/*
 * Declares a string prompt that takes text by reference, a useIME flag and an IsValid check.
 */
using Dravarel.Adk.UI;

namespace Dravarel.Adk.UI.Context
{
	public interface IPromptForString
	{
		string PromptForString(string prompt, ref string text, bool useIME,
							   IsValid<string> isValid);
	}
}
