/*
 * Declares a number prompt that returns a nullable double, takes text by reference, and takes an
 * IsValid check.
 */
using Dravarel.Adk.UI;

namespace Dravarel.Adk.UI.Context
{
	public interface IPromptForNumber
	{
		double? PromptForNumber(string prompt, ref string text,
                                IsValid<double> isValid);
	}
}
