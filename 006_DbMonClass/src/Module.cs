using System;
using System.Runtime.InteropServices;
using System.Security;

/// <summary>
/// Skips the stack walk for unmanaged code permission on each call, so callers of these methods are
/// not checked.
/// </summary>
[SuppressUnmanagedCodeSecurityAttribute]
internal sealed class Module
{
	// Methods
	[DllImport("USER32", CharSet=CharSet.Ansi, SetLastError=true, ExactSpelling=true)]
	public static extern int MessageBoxA(IntPtr p0, IntPtr p1, IntPtr p2, uint p3);
	/// <summary>
	/// Imports take IntPtr and uint throughout, so callers must pass handles, sizes and flags
	/// already in Win32 form.
	/// </summary>
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern int UnmapViewOfFile(IntPtr p0);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern int CloseHandle(IntPtr p0);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern void RaiseException(uint p0, uint p1, uint p2, IntPtr p3);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern uint WaitForSingleObject(IntPtr p0, uint p1);
	/// <summary>
	/// No SetLastError here, so Marshal.GetLastWin32Error is not set by this call.
	/// </summary>
	[DllImport("KERNEL32", ExactSpelling=true)]
	public static extern int SetEvent(IntPtr p0);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr MapViewOfFile(IntPtr p0, uint p1, uint p2, uint p3, uint p4);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr CreateFileMappingA(IntPtr p0, IntPtr p1, uint p2, uint p3, uint p4, IntPtr p5);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr CreateEventA(IntPtr p0, int p1, int p2, IntPtr p3);
	/// <summary>
	/// Reads the thread's last error directly, which the runtime may already have overwritten after
	/// earlier calls.
	/// </summary>
	[DllImport("KERNEL32", ExactSpelling=true)]
	public static extern uint GetLastError();
	[DllImport("KERNEL32", ExactSpelling=true)]
	public static extern void SetLastError(uint p0);
	[DllImport("ADVAPI32", SetLastError=true, ExactSpelling=true)]
	public static extern int SetSecurityDescriptorDacl(IntPtr p0, int p1, IntPtr p2, int p3);
	[DllImport("ADVAPI32", SetLastError=true, ExactSpelling=true)]
	public static extern int InitializeSecurityDescriptor(IntPtr p0, uint p1);
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern IntPtr GetCurrentThread();
	[DllImport("KERNEL32", SetLastError=true, ExactSpelling=true)]
	public static extern int SetThreadPriority(IntPtr p0, int p1);
}
