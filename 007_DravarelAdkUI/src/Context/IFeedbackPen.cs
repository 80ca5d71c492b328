/*
 * Supplies a System.Drawing Pen through the read-only FeedbackPen property.
 */
using System.Drawing;

namespace Dravarel.Adk.UI.Context
{
	public interface IFeedbackPen
	{
		Pen FeedbackPen { get; }
	}
}
