/*
 * Declares the Win32 entry points in KERNEL32, USER32 and ADVAPI32 that the monitor calls through
 * platform invoke. Functions that return a Win32 BOOL are declared as int, where zero means
 * failure, and handles and pointers are declared as IntPtr.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

/// <summary>
/// Skips the runtime's per-call stack walk for the unmanaged-code permission under code access
/// security.
/// </summary>
[SuppressUnmanagedCodeSecurityAttribute]
internal sealed class NativeMethods
{
	/// <summary>
	/// ExactSpelling stops the runtime from appending A or W, so ANSI names are spelled out in
	/// full.
	/// </summary>
	[DllImport("USER32", CharSet=CharSet.Ansi, SetLastError=true, ExactSpelling=true)]
	public static extern int MessageBoxA(IntPtr hWnd, IntPtr lpText, IntPtr lpCaption, uint uType);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern int UnmapViewOfFile(IntPtr lpBaseAddress);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern int CloseHandle(IntPtr hObject);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern void RaiseException(uint dwExceptionCode, uint dwExceptionFlags, uint nNumberOfArguments, IntPtr lpArguments);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern uint WaitForSingleObject(IntPtr hHandle, uint dwMilliseconds);
	/// <summary>
	/// Declared without SetLastError, so a failure leaves no code for Marshal.GetLastWin32Error.
	/// </summary>
	[DllImport("KERNEL32", ExactSpelling=true)]
	public static extern int SetEvent(IntPtr hEvent);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr MapViewOfFile(IntPtr hFileMappingObject, uint dwDesiredAccess, uint dwFileOffsetHigh, uint dwFileOffsetLow, uint dwNumberOfBytesToMap);
	/// <summary>
	/// Passing -1 as hFile backs the mapping with the paging file.
	/// </summary>
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr CreateFileMappingA(IntPtr hFile, IntPtr lpAttributes, uint flProtect, uint dwMaximumSizeHigh, uint dwMaximumSizeLow, IntPtr lpName);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr CreateEventA(IntPtr lpEventAttributes, int bManualReset, int bInitialState, IntPtr lpName);
	/// <summary>
	/// Later calls can overwrite this code, so the monitor reads it straight after the failing
	/// call.
	/// </summary>
	[DllImport("KERNEL32", ExactSpelling=true)]
	public static extern uint GetLastError();
	[DllImport("KERNEL32", ExactSpelling=true)]
	public static extern void SetLastError(uint dwErrCode);
	[DllImport("ADVAPI32", SetLastError=true, ExactSpelling=true)]
	public static extern int SetSecurityDescriptorDacl(IntPtr pSecurityDescriptor, int bDaclPresent, IntPtr pDacl, int bDaclDefaulted);
	/// <summary>
	/// Revision 1 is SECURITY_DESCRIPTOR_REVISION.
	/// </summary>
	[DllImport("ADVAPI32", SetLastError=true, ExactSpelling=true)]
	public static extern int InitializeSecurityDescriptor(IntPtr pSecurityDescriptor, uint dwRevision);
	/// <summary>
	/// Returns a pseudo-handle that needs no CloseHandle.
	/// </summary>
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr GetCurrentThread();
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern int SetThreadPriority(IntPtr hThread, int nPriority);
}
