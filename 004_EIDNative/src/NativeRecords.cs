/*
 * Hold what the reader library writes for the address, identity and SIS card reads, plus the
 * managed holders for photo and certificate bytes. The three laid-out classes are marshalled by
 * position, so field order and types must match the library's record exactly. Each text field is
 * an inline buffer of 256 ANSI bytes, so the address takes 768 bytes. EIDPicture and
 * EIDCertificate are never marshalled; the wrappers in NativeMethods fill them.
 */
using System.Runtime.InteropServices;

namespace EIDNative {
	// Records the reader library fills. Text fields are fixed buffers of FieldSize characters.

	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
	internal class EIDAddress {
		/// <summary>
		/// ByValTStr with a SizeConst of 256 keeps the last byte for the terminating zero, so at
		/// most 255 characters fit, and the text ends at the first zero byte.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string street;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string zip;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string municipality;
	} //EIDAddress

	/// <summary>
	/// Fifteen text fields of 256 bytes take 3840 bytes, followed by the three flags.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
	internal class EIDIdentity {
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string birthDate;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string birthLocation;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string cardNumber;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string chipNumber;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string documentType;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string firstName1;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string firstName2;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string municipality;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string name;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string nationality;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string nationalNumber;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string nobleCondition;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string sex;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string validityDateBegin;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string validityDateEnd;
		/// <summary>
		/// A bool field in a sequential class marshals by default as a 4-byte Win32 BOOL, where any
		/// nonzero value reads as true. The three flags add 12 bytes after the text.
		/// </summary>
		public bool extendedMinority;
		public bool whiteCane;
		public bool yellowCane;
	} //EIDIdentity

	/// <summary>
	/// Eleven text fields and no flags, so 2816 bytes.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
	internal class SISRecord {
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string birthDate;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string captureDate;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string cardName;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string cardNumber;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string firstName;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string initial;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string name;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string sex;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string socialSecurityNumber;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string validityDateBegin;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = NativeMethods.FieldSize)] public string validityDateEnd;
	} //SISRecord

	/// <summary>
	/// The length is kept next to the array and is 0 when no bytes were read.
	/// </summary>
	internal class EIDPicture {
		public byte[] picture;
		public int pictureLength;
	} //EIDPicture

	/// <summary>
	/// ReadCertificate fills this in the same way: the bytes and their length, or null and 0.
	/// </summary>
	internal class EIDCertificate {
		public byte[] certificate;
		public int certificateLength;
	} //EIDCertificate

} //EIDNative
