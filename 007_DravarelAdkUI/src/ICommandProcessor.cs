using System.Collections.Generic;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.Adk.UI.Controls;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// Specifies the contract with an object that controls executing and cancelling
	/// commands
	/// </summary>
	public interface ICommandProcessor
	{
		/// <summary>
		/// Initiate a command and controls its execution in the given context
		/// </summary>
		/// <param name="command"><see cref="ICommand"/> to be executed</param>
		/// <param name="level">value at which the command is to execute</param>
		void Start(ICommand command, int level);
		/// <summary>
		/// Get the highest value at which any command is currently executing in
		/// the given context
		/// </summary>
		int Level { get; }
		/// <summary>
		/// Gets the <see cref="Viewer"/>s known to the command controller
		/// </summary>
		ICollection<Viewer> Viewers { get; }
	}
}
