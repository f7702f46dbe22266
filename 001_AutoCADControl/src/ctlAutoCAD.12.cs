using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AutoCADControl
{
	public partial class ctlAutoCAD : UserControl, IMessageFilter
	{
		int IMessageFilter.HandleInComingCall(int dwCallType, nint hTaskCaller, int dwTickCount, nint lpInterfaceInfo)
		{
			int result;
			// 0 accepts every incoming call as handled.
			result = 0;
			return result;
		}

		int IMessageFilter.RetryRejectedCall(nint hTaskCallee, int dwTickCount, int dwRejectType)
		{
			int result;
			Logger.LogError("RetryRejectedCall");
			// Returning 1000 makes COM retry the rejected call after 1000 ms; it never cancels, so
			// every retry is logged.
			result = 1000;
			return result;
		}

		int IMessageFilter.MessagePending(nint hTaskCallee, int dwTickCount, int dwPendingType)
		{
			int result;
			// 1 keeps waiting without dispatching the pending message.
			result = 1;
			return result;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			acadPicture = new PictureBox();
			((ISupportInitialize)acadPicture).BeginInit();
			SuspendLayout();
			acadPicture.BackColor = Color.Black;
			acadPicture.Location = new Point(-33, -32);
			acadPicture.Margin = new Padding(6, 6, 6, 6);
			acadPicture.Name = "acadPicture";
			acadPicture.Size = new Size(1462, 723);
			acadPicture.TabIndex = 2;
			acadPicture.TabStop = false;
			acadPicture.Resize += new EventHandler(Picture1_Resize);
			AutoScaleDimensions = new SizeF(11f, 24f);
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(acadPicture);
			Margin = new Padding(6, 6, 6, 6);
			Name = "ctlAutoCAD";
			Size = new Size(1434, 694);
			Resize += new EventHandler(ctlAutoCAD_Resize);
			((ISupportInitialize)acadPicture).EndInit();
			ResumeLayout(performLayout: false);
		}
	}
}
