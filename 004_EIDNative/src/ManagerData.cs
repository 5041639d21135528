using System.Runtime.InteropServices;

namespace EIDNative {
	/// <summary>
	/// Card state callback, called by the reader library without arguments
	/// </summary>
	public delegate void ManagerProc();

	/// <summary>
	/// Card error callback, called by the reader library with its error code
	/// </summary>
	public delegate void ManagerErrorProc(int error);

	/// <summary>
	/// Callbacks handed to the reader library on every InitReader; the library calls back through
	/// them. The field order is the layout the library reads.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public class ManagerData {
		public ManagerProc CardActive;
		public ManagerProc CardInserted;
		public ManagerProc CardInvalid;
		public ManagerProc CardRemoved;
		public ManagerProc CardWaiting;
		public ManagerErrorProc Error;
	} //ManagerData

} //EIDNative
