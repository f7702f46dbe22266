/*
 * Handles COM message-filter callbacks for the control by accepting incoming calls, logging and
 * retrying rejected ones, and disposing designer components.
 */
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
			result = 0;
			return result;
		}

		int IMessageFilter.RetryRejectedCall(nint hTaskCallee, int dwTickCount, int dwRejectType)
		{
			int result;
			Logger.LogError("RetryRejectedCall");
			// Under the COM message-filter contract, a value of 100 or more asks for the rejected
			// call to be retried after that many milliseconds, so here after one second.
			result = 1000;
			return result;
		}

		int IMessageFilter.MessagePending(nint hTaskCallee, int dwTickCount, int dwPendingType)
		{
			int result;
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
	}
}
