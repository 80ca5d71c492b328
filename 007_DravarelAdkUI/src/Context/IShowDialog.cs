using System.Windows.Forms;

namespace Dravarel.Adk.UI.Context
{
	/// <summary>
	/// Lets a command show forms through its context, either modal or modeless.
	/// </summary>
	public interface IShowDialog
	{
		/// <summary>
		/// Display a modal dialog
		/// </summary>
		/// <param name="form">A form</param>
		DialogResult ShowDialog(Form form);
		/// <summary>
		/// Display a modeless form
		/// </summary>
		/// <param name="form">A form</param>
		void Show(Form form);
	}
}
