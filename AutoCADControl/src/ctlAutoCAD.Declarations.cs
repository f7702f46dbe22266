/*
 * Declares nested value types and a process-kind enum for ctlAutoCAD, a managed declaration of the
 * COM message-filter interface, and Win32 window functions. Because the code sits inside namespace
 * AutoCADControl, the IMessageFilter the control implements resolves to the COM interface declared
 * here, not the Windows Forms one imported by the using directives.
 */
using log4net;
using Microsoft.CSharp.RuntimeBinder;
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;


namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
		public struct Coor
		{
			public double X;
			public double Y;
			public double h;
		}

		public struct ContoursLayerType
		{
			public short Unused;

			public short Doubled;

			public short Dashed;

			public float intervals;
		}

		public struct AcadVersionsNames
		{
			public string DisplayName;

			public string ApplicationName;

			public string RegistryName;
		}

		private enum AcadProccessType
		{
			Main,
			Pipes
		}
    }

	/// <summary>
	/// The interface ID is that of the standard COM IMessageFilter, so COM can call the control
	/// through this interface when it is registered as the thread's message filter.
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	[Guid("00000016-0000-0000-C000-000000000046")]
	public interface IMessageFilter
	{
		/// <summary>
		/// PreserveSig returns each method's int result to COM as-is, rather than turning it into
		/// an HRESULT or an exception, so the implementation chooses the exact reply code.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig)]
		int HandleInComingCall(int dwCallType, IntPtr hTaskCaller, int dwTickCount, IntPtr lpInterfaceInfo);

		[MethodImpl(MethodImplOptions.PreserveSig)]
		int RetryRejectedCall(IntPtr hTaskCallee, int dwTickCount, int dwRejectType);

		[MethodImpl(MethodImplOptions.PreserveSig)]
		int MessagePending(IntPtr hTaskCallee, int dwTickCount, int dwPendingType);
	}

    internal static class WinAPI
    {
        /// <summary>
        /// Command values passed as wCmd to GetWindow when walking sibling windows.
        /// </summary>
        public const short GW_HWNDFIRST = 0;
        public const short GW_HWNDLAST = 1;
        public const short GW_HWNDNEXT = 2;

        /// <summary>
        /// Index for GetWindowLong and SetWindowLong that selects the window style; WS_TILEDWINDOW
        /// is the combined caption, frame and minimize/maximize style bits.
        /// </summary>
        public const Int32 GWL_STYLE = -16;
        public const Int32 WS_TILEDWINDOW = 0x0CF0000;

        public const Int32 SW_SHOWMAXIMIZED = 3;
        /// <summary>
        /// Virtual-key code for Esc, sent through keybd_event.
        /// </summary>
        public const Int32 VK_ESCAPE = 27;

        /// <summary>
        /// Window handles are passed as 32-bit integers throughout this class.
        /// </summary>
        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 GetWindow(Int32 hWnd, Int32 wCmd);

        /// <summary>
        /// Writes at most cch - 1 characters plus a terminator into lpString and returns the copied
        /// length, or zero.
        /// </summary>
        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 GetWindowText(Int32 hWnd, StringBuilder lpString, Int32 cch);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 FindWindowEx(Int32 hWndParent, Int32 hWndChildAfter, String lpClassName, String lpWindowName);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 FindWindow(String lpClassName, String lpWindowName);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 SetParent(Int32 hWndChild, Int32 hWndNewParent);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 GetWindowLong(Int32 hWnd, Int32 nIndex);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 SetWindowLong(Int32 hWnd, Int32 nIndex, Int32 dwNewLong);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 MoveWindow(Int32 hWnd, Int32 X, Int32 Y, Int32 nWidth, Int32 nHeight, Int32 bRepaint);

        [DllImport("User32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern Int32 ShowWindow(Int32 hWnd, Int32 nCmdShow);

        [DllImport("User32.dll")]
        public static extern uint GetWindowThreadProcessId(Int32 hWnd, out uint lpdwProcessId);

        [DllImport("User32.dll")]
        public static extern Int32 GetDesktopWindow();

        [DllImport("user32.dll")]
        public static extern void keybd_event(byte bVk, byte bScan, uint dwFlags, uint dwExtraInfo);

        [DllImport("user32.dll")]
        public static extern Int32 SetForegroundWindow(Int32 hWnd);
    }
}
