/*
 * Declares an angle prompt that returns a nullable double, takes text by reference, and takes an
 * IsValid check.
 */
using Dravarel.Adk.UI;

namespace Dravarel.Adk.UI.Context
{
	public interface IPromptForAngle
	{
		double? PromptForAngle(string prompt, ref string text,
                               IsValid<double> isValid);
	}
}
