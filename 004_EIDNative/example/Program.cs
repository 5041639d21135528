/*
 * Console example of EIDCard. It requires two file arguments, hooks CardError to print the
 * library's error text, initialises the reader and reads the identity. If ReadId fails it releases
 * the reader and exits with code 2. Otherwise it prints identity and address, writes the photo
 * bytes and the authentication certificate to the given paths, then releases the reader.
 */
using System;
using System.IO;
using EIDNative;

namespace EIDNativeExample
{
	/// <summary>
	/// Reads the card in the reader: prints identity and address, saves photo and authentication
	/// certificate to the files named on the command line.
	/// </summary>
	public static class Program
	{
		public static int Main(string[] args)
		{
			if (args.Length != 2)
			{
				Console.WriteLine("usage: EIDNativeExample <photo.jpg> <authentication.crt>");
				return 1;
			}
			EIDCard card = new EIDCard();
			card.CardError += (s, e) => Console.WriteLine("Card error: " + EIDCard.GetErrorStr(e.Error));
			card.InitReader();
			// SelectedReader indexes the list that ListReaders returns.
			Console.WriteLine("Reader      : " + EIDCard.ListReaders()[card.SelectedReader]);
			if (!card.ReadId())
			{
				card.DoneReader();
				return 2;
			}
			Identity id = card.Identity;
			Console.WriteLine("Name        : " + id.FirstName1 + " " + id.Surname);
			Console.WriteLine("Born        : " + id.BirthDate + " in " + id.BirthLocation);
			Console.WriteLine("Nationality : " + id.Nationality + " (" + id.NationalityISO + ")");
			Console.WriteLine("Card        : " + id.CardNumber + ", valid " + id.ValidityDateBegin + " - " + id.ValidityDateEnd);
			Console.WriteLine("Address     : " + card.Address.Street + ", " + card.Address.Zip + " " + card.Address.Municipality);
			byte[] photo = card.ReadPictureBytes();
			// ReadPictureBytes can return null, and then no photo file is written.
			if (photo != null)
			{
				File.WriteAllBytes(args[0], photo);
				Console.WriteLine("Photo       : " + args[0] + " (" + photo.Length + " bytes)");
			}
			if (card.SaveAuthenticationCertificate(args[1]))
				Console.WriteLine("Certificate : " + args[1]);
			card.DoneReader();
			return 0;
		}
	}
}
