/*
 * Declares a distance prompt that returns a nullable double, takes text by reference, and takes an
 * IsValid check.
 */
using Dravarel.Adk.UI;

namespace Dravarel.Adk.UI.Context
{
	public interface IPromptForDistance
	{
		double? PromptForDistance(string prompt, ref string text,
                                  IsValid<double> isValid);
	}
}
