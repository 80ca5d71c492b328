namespace Dravarel.Adk.UI
{
	/// <summary>
	/// Defines delegate for checking if a value is valid
	/// </summary>
	/// <param name="value">Value to be verified</param>
	/// <returns>true, if the value is valid; otherwise, false</returns>
	public delegate bool IsValid<T>(T value);
}
