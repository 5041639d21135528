/*
 * Declares the entry points of the native card reader library and wraps the ones that return raw
 * bytes. Every byte read goes through ReadData, which hands the native call a 65536-byte buffer,
 * treats a negative result as failure and trims the buffer to the returned length. The picture and
 * certificate wrappers store those bytes and their length in a record and return whether bytes
 * arrived. ListReaders splits the bytes into names instead.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace EIDNative {
	/// <summary>
	/// Declarations of the native card reader library. A missing library reaches the caller as
	/// DllNotFoundException.
	/// </summary>
	internal static class NativeMethods {
		/// <summary>
		/// Every DllImport here resolves against this name, so the runtime loads the library on the
		/// first call into any of them.
		/// </summary>
		private const string ReaderLibrary = "BeidReader.dll";
		/// <summary>
		/// Every text field in the record classes uses this as its SizeConst, so changing it
		/// changes their marshalled layout, which has to match what the library writes.
		/// </summary>
		internal const int FieldSize = 256;
		/// <summary>
		/// Buffer size for the photo, the certificates and the reader list
		/// </summary>
		private const int DataSize = 65536;

		[DllImport(ReaderLibrary)]
		internal static extern bool InitReader(ManagerData md);

		[DllImport(ReaderLibrary)]
		internal static extern bool InitReaderEx(ManagerData md);

		[DllImport(ReaderLibrary)]
		internal static extern bool InitSelectedReader(ManagerData md, int readerNumber);

		[DllImport(ReaderLibrary)]
		internal static extern bool SelectReader(int readerNumber);

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool SelectReaderByName(string readerName);

		[DllImport(ReaderLibrary)]
		internal static extern int GetSelectedReaderIndex();

		[DllImport(ReaderLibrary)]
		internal static extern int GetReadersCount();

		[DllImport(ReaderLibrary)]
		internal static extern void DoneReader();

		/// <summary>
		/// With [In, Out] the class is copied to native memory and back, so what the library writes
		/// into its fields shows up in the managed object after the call.
		/// </summary>
		[DllImport(ReaderLibrary)]
		internal static extern bool ReadAddress([In, Out] EIDAddress address);

		[DllImport(ReaderLibrary)]
		internal static extern bool ReadIDData([In, Out] EIDIdentity identity);

		[DllImport(ReaderLibrary)]
		internal static extern bool ReadSISCard([In, Out] SISRecord record);

		[DllImport(ReaderLibrary)]
		internal static extern bool IsEIDCard();

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool VerifyPin(string pinValue);

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool SaveAuthenticationCertificate(string fileName);

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool SaveCaCertificate(string fileName);

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool SaveNonRepudiationCertificate(string fileName);

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool SaveRootCaCertificate(string fileName);

		[DllImport(ReaderLibrary, CharSet = CharSet.Ansi)]
		internal static extern bool SaveRrnCertificate(string fileName);

		/// <summary>
		/// CharSet.Auto makes the runtime bind the Unicode form on current Windows, and lpBuffer
		/// receives the message text.
		/// </summary>
		[DllImport("kernel32.dll", CharSet = CharSet.Auto)]
		internal static extern int FormatMessage(int dwFlags, HandleRef lpSource, int dwMessageId, int dwLanguageId, StringBuilder lpBuffer, int nSize, HandleRef arguments);

		// The buffer readers below return the number of bytes written, or -1 when the read fails.

		[DllImport(ReaderLibrary, EntryPoint = "ListReaders")]
		private static extern int ListReadersData(byte[] buffer, int size);

		/// <summary>
		/// EntryPoint frees the exported name for the managed wrapper below, which fills a record
		/// instead of a buffer.
		/// </summary>
		[DllImport(ReaderLibrary, EntryPoint = "ReadPictureEx")]
		private static extern int ReadPictureData(byte[] buffer, int size);

		[DllImport(ReaderLibrary, EntryPoint = "ReadAuthenticationCertificate")]
		private static extern int ReadAuthenticationCertificateData(byte[] buffer, int size);

		[DllImport(ReaderLibrary, EntryPoint = "ReadCaCertificate")]
		private static extern int ReadCaCertificateData(byte[] buffer, int size);

		[DllImport(ReaderLibrary, EntryPoint = "ReadNonRepudiationCertificate")]
		private static extern int ReadNonRepudiationCertificateData(byte[] buffer, int size);

		[DllImport(ReaderLibrary, EntryPoint = "ReadRootCaCertificate")]
		private static extern int ReadRootCaCertificateData(byte[] buffer, int size);

		[DllImport(ReaderLibrary, EntryPoint = "ReadRrnCertificate")]
		private static extern int ReadRrnCertificateData(byte[] buffer, int size);

		/// <summary>
		/// Reader names; the library writes them one after another, each ended by a zero byte.
		/// </summary>
		internal static string[] ListReaders() {
			// ReadData gives null when the library reports failure. The last byte is dropped as
			// the terminator of the final name: "A\0B\0" is four bytes, the first three decode to
			// "A\0B", and the split gives "A" and "B".
			byte[] names = ReadData(ListReadersData);
			// A failed listing and an empty one both come out as an empty array.
			if (names == null || names.Length == 0)
				return new string[0];
			return Encoding.UTF8.GetString(names, 0, names.Length - 1).Split('\0');
		} //ListReaders

		internal static bool ReadPictureEx(EIDPicture picture) {
			picture.picture = ReadData(ReadPictureData);
			// The length follows the array and is 0 when the read failed.
			picture.pictureLength = picture.picture == null ? 0 : picture.picture.Length;
			return picture.picture != null;
		} //ReadPictureEx

		internal static bool ReadAuthenticationCertificate(EIDCertificate certificate) {
			return ReadCertificate(ReadAuthenticationCertificateData, certificate);
		}

		internal static bool ReadCaCertificate(EIDCertificate certificate) {
			return ReadCertificate(ReadCaCertificateData, certificate);
		}

		internal static bool ReadNonRepudiationCertificate(EIDCertificate certificate) {
			return ReadCertificate(ReadNonRepudiationCertificateData, certificate);
		}

		internal static bool ReadRootCaCertificate(EIDCertificate certificate) {
			return ReadCertificate(ReadRootCaCertificateData, certificate);
		}

		internal static bool ReadRrnCertificate(EIDCertificate certificate) {
			return ReadCertificate(ReadRrnCertificateData, certificate);
		}

		/// <summary>
		/// All five certificate wrappers call this and differ only in the native function they
		/// pass.
		/// </summary>
		private static bool ReadCertificate(Func<byte[], int, int> read, EIDCertificate certificate) {
			certificate.certificate = ReadData(read);
			certificate.certificateLength = certificate.certificate == null ? 0 : certificate.certificate.Length;
			return certificate.certificate != null;
		} //ReadCertificate

		private static byte[] ReadData(Func<byte[], int, int> read) {
			byte[] buffer = new byte[DataSize];
			int length = read(buffer, buffer.Length);
			// Any negative count is a failure, not only -1.
			if (length < 0)
				return null;
			// A count of 0 yields an empty array rather than null, so the wrappers report success
			// with length 0.
			Array.Resize(ref buffer, length);
			return buffer;
		} //ReadData

	} //NativeMethods

} //EIDNative
