/*
 * A dialog that shows a MessageList in a read-only text box. On load it uses the error icon if
 * there are unseen messages, otherwise the info icon. It then fills the box from the list and
 * enables Clear only while the list is not empty. Clear empties both the list and the box, and
 * closing the dialog marks the messages as seen, so the next opening shows the info icon.
 */
namespace ADKViewer
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;

	public class ShowMessages : System.Windows.Forms.Form
	{
		//
		// API
		//
		internal ShowMessages(MessageList msg, Icon errorIcon, Icon infoIcon)
		{
			theMessages = msg;
			ErrorIcon = errorIcon;
			InfoIcon = infoIcon;
			//
			// Required for winform Designer support
			//
			InitializeComponent();

			Verify();
		}

		//
		//  Clean up any resources being used.
		//
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ShowMessages));
			this.Close_Button = new System.Windows.Forms.Button();
			this.Clear_Button = new System.Windows.Forms.Button();
			this.textBox1 = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// Close_Button
			// 
			this.Close_Button.AccessibleDescription = resources.GetString("Close_Button.AccessibleDescription");
			this.Close_Button.AccessibleName = resources.GetString("Close_Button.AccessibleName");
			this.Close_Button.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("Close_Button.Anchor")));
			this.Close_Button.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Close_Button.BackgroundImage")));
			this.Close_Button.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.Close_Button.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("Close_Button.Dock")));
			this.Close_Button.Enabled = ((bool)(resources.GetObject("Close_Button.Enabled")));
			this.Close_Button.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("Close_Button.FlatStyle")));
			this.Close_Button.Font = ((System.Drawing.Font)(resources.GetObject("Close_Button.Font")));
			this.Close_Button.Image = ((System.Drawing.Image)(resources.GetObject("Close_Button.Image")));
			this.Close_Button.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("Close_Button.ImageAlign")));
			this.Close_Button.ImageIndex = ((int)(resources.GetObject("Close_Button.ImageIndex")));
			this.Close_Button.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("Close_Button.ImeMode")));
			this.Close_Button.Location = ((System.Drawing.Point)(resources.GetObject("Close_Button.Location")));
			this.Close_Button.Name = "Close_Button";
			this.Close_Button.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("Close_Button.RightToLeft")));
			this.Close_Button.Size = ((System.Drawing.Size)(resources.GetObject("Close_Button.Size")));
			this.Close_Button.TabIndex = ((int)(resources.GetObject("Close_Button.TabIndex")));
			this.Close_Button.Text = resources.GetString("Close_Button.Text");
			this.Close_Button.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("Close_Button.TextAlign")));
			this.Close_Button.Visible = ((bool)(resources.GetObject("Close_Button.Visible")));
			// 
			// Clear_Button
			// 
			this.Clear_Button.AccessibleDescription = resources.GetString("Clear_Button.AccessibleDescription");
			this.Clear_Button.AccessibleName = resources.GetString("Clear_Button.AccessibleName");
			this.Clear_Button.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("Clear_Button.Anchor")));
			this.Clear_Button.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Clear_Button.BackgroundImage")));
			this.Clear_Button.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("Clear_Button.Dock")));
			this.Clear_Button.Enabled = ((bool)(resources.GetObject("Clear_Button.Enabled")));
			this.Clear_Button.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("Clear_Button.FlatStyle")));
			this.Clear_Button.Font = ((System.Drawing.Font)(resources.GetObject("Clear_Button.Font")));
			this.Clear_Button.Image = ((System.Drawing.Image)(resources.GetObject("Clear_Button.Image")));
			this.Clear_Button.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("Clear_Button.ImageAlign")));
			this.Clear_Button.ImageIndex = ((int)(resources.GetObject("Clear_Button.ImageIndex")));
			this.Clear_Button.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("Clear_Button.ImeMode")));
			this.Clear_Button.Location = ((System.Drawing.Point)(resources.GetObject("Clear_Button.Location")));
			this.Clear_Button.Name = "Clear_Button";
			this.Clear_Button.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("Clear_Button.RightToLeft")));
			this.Clear_Button.Size = ((System.Drawing.Size)(resources.GetObject("Clear_Button.Size")));
			this.Clear_Button.TabIndex = ((int)(resources.GetObject("Clear_Button.TabIndex")));
			this.Clear_Button.Text = resources.GetString("Clear_Button.Text");
			this.Clear_Button.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("Clear_Button.TextAlign")));
			this.Clear_Button.Visible = ((bool)(resources.GetObject("Clear_Button.Visible")));
			this.Clear_Button.Click += new System.EventHandler(this.Clear_Button_Click);
			// 
			// textBox1
			// 
			this.textBox1.AccessibleDescription = resources.GetString("textBox1.AccessibleDescription");
			this.textBox1.AccessibleName = resources.GetString("textBox1.AccessibleName");
			this.textBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("textBox1.Anchor")));
			this.textBox1.AutoSize = ((bool)(resources.GetObject("textBox1.AutoSize")));
			this.textBox1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("textBox1.BackgroundImage")));
			this.textBox1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("textBox1.Dock")));
			this.textBox1.Enabled = ((bool)(resources.GetObject("textBox1.Enabled")));
			this.textBox1.Font = ((System.Drawing.Font)(resources.GetObject("textBox1.Font")));
			this.textBox1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("textBox1.ImeMode")));
			this.textBox1.Location = ((System.Drawing.Point)(resources.GetObject("textBox1.Location")));
			this.textBox1.MaxLength = ((int)(resources.GetObject("textBox1.MaxLength")));
			this.textBox1.Multiline = ((bool)(resources.GetObject("textBox1.Multiline")));
			this.textBox1.Name = "textBox1";
			this.textBox1.PasswordChar = ((char)(resources.GetObject("textBox1.PasswordChar")));
			this.textBox1.ReadOnly = true;
			this.textBox1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("textBox1.RightToLeft")));
			this.textBox1.ScrollBars = ((System.Windows.Forms.ScrollBars)(resources.GetObject("textBox1.ScrollBars")));
			this.textBox1.Size = ((System.Drawing.Size)(resources.GetObject("textBox1.Size")));
			this.textBox1.TabIndex = ((int)(resources.GetObject("textBox1.TabIndex")));
			this.textBox1.Text = resources.GetString("textBox1.Text");
			this.textBox1.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("textBox1.TextAlign")));
			this.textBox1.Visible = ((bool)(resources.GetObject("textBox1.Visible")));
			this.textBox1.WordWrap = ((bool)(resources.GetObject("textBox1.WordWrap")));
			// 
			// ShowMessages
			// 
			this.AcceptButton = this.Close_Button;
			this.AccessibleDescription = ((string)(resources.GetObject("$this.AccessibleDescription")));
			this.AccessibleName = ((string)(resources.GetObject("$this.AccessibleName")));
			this.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("$this.Anchor")));
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.CancelButton = this.Close_Button;
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Controls.Add(this.textBox1);
			this.Controls.Add(this.Clear_Button);
			this.Controls.Add(this.Close_Button);
			this.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("$this.Dock")));
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "ShowMessages";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.ShowInTaskbar = false;
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
			this.Visible = ((bool)(resources.GetObject("$this.Visible")));
			this.Closing += new System.ComponentModel.CancelEventHandler(this.ShowMessages_Closing);
			this.Load += new System.EventHandler(this.ShowMessages_Load);
			this.ResumeLayout(false);

		}
		#endregion

		private void Clear_Button_Click(object sender, System.EventArgs e)
		{
			theMessages.Clear();
			// The box holds a copy from Messages, so clearing the list alone would leave the old
			// lines on screen.
			textBox1.Lines = new string[0];
			Verify();
		}

		private void ShowMessages_Load(object sender, System.EventArgs e)
		{
			//
			// Choose icon based on whether messages are new
			//
			if (!theMessages.SeenMessages)
			{
				this.Icon = ErrorIcon;
			}
			else
			{
				this.Icon = InfoIcon;
			}

			//
			// Set the messages;
			//
			textBox1.Lines = theMessages.Messages;
			
			// suppress selecting all text
			textBox1.SelectionLength = 0;
			// Places the caret after the last line, so the whole text is not shown selected.
			textBox1.SelectionStart = textBox1.TextLength;

			Verify();
		}

		private void ShowMessages_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Runs whether the dialog is closed by the Close button, Escape or the title bar,
			// because Close_Button is both AcceptButton and CancelButton.
			theMessages.SeenMessages = true;
		}

		//
		// Private members
		//
		private void Verify()
		{
			// Called after every change to the list, so Clear is disabled whenever the list is
			// empty.
			Clear_Button.Enabled = theMessages.Count > 0;
		}
		#region private states
		MessageList theMessages;
		#endregion
		private System.Windows.Forms.Button Clear_Button;
		private System.Windows.Forms.TextBox textBox1;
		private System.Windows.Forms.Button Close_Button;
		Icon ErrorIcon, InfoIcon;
		private System.ComponentModel.Container components;
	}
}
