/*
 * Declares Windows CE coredll entry points for opening a device, creating an event, waiting on a
 * handle and sending device I/O controls. Two public overloads fill in the CreateFile and
 * CreateEvent arguments that never vary.
 */
using System;
using System.Runtime.InteropServices;

namespace DALIDocViewer
{
    /// <summary>
    /// The panel's coredll calls that PollButtons makes to read the key device.
    /// </summary>
    public class CommAPI
    {
        /// <summary>
        /// Win32 access rights, combined so the device is opened for reading and writing.
        /// </summary>
        private const UInt32 GENERIC_READ = 0x80000000;
        private const UInt32 GENERIC_WRITE = 0x40000000;
        /// <summary>
        /// Creation disposition that fails instead of creating anything when the device does not
        /// exist.
        /// </summary>
        private const UInt32 OPEN_EXISTING = 3;

        [DllImport("coredll", EntryPoint = "CreateFile")]
        private static extern IntPtr CreateFile(string lpFileName, UInt32 dwDesiredAccess, UInt32 dwShareMode,
            IntPtr lpSecurityAttributes, UInt32 dwCreationDisposition, UInt32 dwFlagsAndAttributes, IntPtr hTemplateFile);

        [DllImport("coredll", EntryPoint = "CreateEvent")]
        private static extern IntPtr CreateEvent(IntPtr lpEventAttributes, bool bManualReset, bool bInitialState, string lpName);

        /// <summary>
        /// Waits up to dwMilliseconds for the handle to be signalled and returns the Win32 wait
        /// result.
        /// </summary>
        [DllImport("coredll", EntryPoint = "WaitForSingleObject")]
        public static extern int WaitForSingleObject(IntPtr hHandle, int dwMilliseconds);

        /// <summary>
        /// Takes the device handle as an int, so a handle from CreateFile has to be converted
        /// first; lpBytesReturned receives the number of bytes put into lpOutBuffer.
        /// </summary>
        [DllImport("coredll", EntryPoint = "DeviceIoControl")]
        public static extern bool DeviceIoControlCE(int hDevice, int dwIoControlCode, byte[] lpInBuffer, int nInBufferSize,
            byte[] lpOutBuffer, int nOutBufferSize, ref int lpBytesReturned, IntPtr lpOverlapped);

        /// <summary>Opens a device such as "KEY1:" for reading and writing; -1 when it isn't there.</summary>
        public static IntPtr CreateFile(string port)
        {
            // Share mode 0 opens the device exclusively; no security attributes, flags or template
            // are passed.
            return CreateFile(port, GENERIC_READ | GENERIC_WRITE, 0, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero);
        }

        public static IntPtr CreateEvent(bool bManualReset, bool bInitialState, string lpName)
        {
            // Passes no security attributes; a null name gives an unnamed event.
            return CreateEvent(IntPtr.Zero, bManualReset, bInitialState, lpName);
        }
    }
}
