/*
 * Collects message lines and tracks whether the user has seen them. Add appends lines and marks
 * them unseen, Clear empties the list and marks it seen, and ShowMessages reads Messages, Count
 * and SeenMessages.
 */
namespace ADKViewer
{
	using System;
	using System.Collections;
	using System.Windows.Forms;

	internal class MessageList
	{
		internal MessageList()
		{
		}
		#region accessors
		internal int Count
		{
			get
			{
				return messages.Count;
			}
		}
		public bool SeenMessages
		{
			get
			{
				return seenMessages;
			}
			set
			{
				seenMessages = value;
			}
		}
		internal string[] Messages
		{
			get
			{
				// Copies into a new array, so a caller can change the result without touching the
				// stored list.
				string[] msgs = new string[messages.Count];
				int i = 0;
				foreach (string m in messages)
				{
					msgs[i++] = m;
				}
				return msgs;
			}
		}
		#endregion

		#region API accessor functions
		internal void AddQuietly(string msg)
		{
			//
			// Split out message into lines and indent so it stands
			// out on its own
			//
			string[] lines = msg.Split('\n');
			// Starts at 1 so only continuation lines are indented: "a\nb" is stored as "a" and "
			// b".
			for (int i = 1; i < lines.Length; i++)
			{
				lines[i] = "    " + lines[i];
			}
			messages.AddRange(lines);
		}

		internal void Add(string msg)
		{
			AddQuietly(msg);
			seenMessages = false;
		}

		public void Clear()
		{
			messages.Clear();
			seenMessages = true;
		}

		#endregion

		#region private members
		private ArrayList messages = new ArrayList(42);
		private bool seenMessages = true;
		#endregion
	}
}
