/*
 * Exercises EIDCard against the reader library as the tests set it up. The card's content comes
 * from files in a temporary directory named by EID_CARD_DIR, and the reader list comes from
 * EID_READERS. Each test instance gets a fresh directory and card, and the constructor writes
 * identity, address and PIN files. Dispose shuts the reader down before removing the directory.
 * Every read is expected to fail until InitReader has been called.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using EIDNative;
using Xunit;

// The reader library keeps one state for the process, so these tests run one after another.
public class EIDCardTests : IDisposable
{
	/// <summary>
	/// The "N" format gives 32 hex digits with no dashes, so each test instance gets its own
	/// directory.
	/// </summary>
	private readonly string dir = Path.Combine(Path.GetTempPath(), "eidcard-" + Guid.NewGuid().ToString("N"));
	private readonly EIDCard card = new EIDCard();

	public EIDCardTests()
	{
		Directory.CreateDirectory(dir);
		Environment.SetEnvironmentVariable("EID_CARD_DIR", dir);
		// Environment variables are process-wide, so clearing the reader list here stops a value
		// set by an earlier test from reaching the next one.
		Environment.SetEnvironmentVariable("EID_READERS", null);
		// Key=value lines. whiteCane=1 is expected to come through as true, and the date is
		// written as yyyyMMdd.
		Write("identity.txt", "name=Peeters\nfirstName1=Jan\nbirthDate=19800115\nnationality=BE\nwhiteCane=1\n");
		Write("address.txt", "street=Kerkstraat 1\nzip=9000\nmunicipality=Gent\n");
		Write("pin.txt", "1234\n");
	}

	public void Dispose()
	{
		// DoneReader runs here even when the test already called it; the first test also calls it
		// twice in a row.
		card.DoneReader();
		Directory.Delete(dir, true);
	}

	private void Write(string name, string text)
	{
		File.WriteAllText(Path.Combine(dir, name), text);
	}

	[Fact]
	public void InitAndDoneReaderGateTheReads()
	{
		card.InitReader();
		Assert.True(card.ReadId());
		// After DoneReader, reads fail until InitReader is called again, here through the overload
		// that takes false.
		card.DoneReader();
		Assert.False(card.ReadId());
		card.DoneReader();
		card.InitReader(false);
		Assert.True(card.ReadId());
	}

	[Fact]
	public void ReadIdFillsIdentityAndAddress()
	{
		card.InitReader();
		Assert.True(card.ReadId());
		Assert.Equal("Peeters", card.Identity.Surname);
		// 19800115 is expected as 15 January 1980 in the current culture's short date format.
		Assert.Equal(new DateTime(1980, 1, 15).ToShortDateString(), card.Identity.BirthDate);
		// The two-letter code is expected to give the full name as Nationality and to stay as
		// NationalityISO.
		Assert.Equal("Belgium", card.Identity.Nationality);
		Assert.Equal("BE", card.Identity.NationalityISO);
		Assert.True(card.Identity.WhiteCane);
		Assert.Equal("Kerkstraat 1|9000|Gent", card.Address.Street + "|" + card.Address.Zip + "|" + card.Address.Municipality);
	}

	[Fact]
	public void ReadIdLooksUpNationalityText()
	{
		// The reverse case: a full name in the file is expected to be looked up to its code.
		Write("identity.txt", "nationality=Netherlands\n");
		card.InitReader();
		Assert.True(card.ReadId());
		Assert.Equal("Netherlands", card.Identity.Nationality);
		Assert.Equal("NL", card.Identity.NationalityISO);
	}

	[Fact]
	public void FailedReadClearsEarlierData()
	{
		card.InitReader();
		Assert.True(card.ReadId());
		File.Delete(Path.Combine(dir, "identity.txt"));
		Assert.False(card.ReadId());
		// After a failed identity read the identity fields are cleared, but the address from the
		// earlier read stays.
		Assert.Null(card.Identity.Surname);
		Assert.Equal("Gent", card.Address.Municipality);
	}

	[Fact]
	public void ReadSisIdFillsSisIdentity()
	{
		Write("sis.txt", "name=Peeters\nsocialSecurityNumber=80011512345\n");
		card.InitReader();
		Assert.True(card.ReadSisId());
		Assert.Equal("Peeters", card.SISIdentity.Name);
		Assert.Equal("80011512345", card.SISIdentity.SocialSecurityNumber);
	}

	[Fact]
	public void ReadPictureGivesPhotoAndBytes()
	{
		MemoryStream jpeg = new MemoryStream();
		// An 8 by 6 bitmap saved as JPEG; the bytes must come back unchanged and decode to the
		// same size.
		new Bitmap(8, 6).Save(jpeg, ImageFormat.Jpeg);
		File.WriteAllBytes(Path.Combine(dir, "photo.jpg"), jpeg.ToArray());
		card.InitReader();
		Assert.Equal(jpeg.ToArray(), card.ReadPictureBytes());
		Assert.True(card.ReadPicture());
		Assert.Equal(new Size(8, 6), card.Picture.Size);
		// An empty photo file counts as no picture: null bytes and a false ReadPicture.
		File.WriteAllBytes(Path.Combine(dir, "photo.jpg"), new byte[0]);
		Assert.Null(card.ReadPictureBytes());
		Assert.False(card.ReadPicture());
	}

	[Fact]
	public void EachCertificateIsReadAndSaved()
	{
		var certificates = new Dictionary<string, Tuple<Func<byte[]>, Func<string, bool>>> {
			{ "authentication.crt", Tuple.Create<Func<byte[]>, Func<string, bool>>(card.ReadAuthenticationCertificate, card.SaveAuthenticationCertificate) },
			{ "ca.crt", Tuple.Create<Func<byte[]>, Func<string, bool>>(card.ReadCACertificate, card.SaveCACertificate) },
			{ "nonrepudiation.crt", Tuple.Create<Func<byte[]>, Func<string, bool>>(card.ReadNonRepudiationCertificate, card.SaveNonRepudiationCertificate) },
			{ "rootca.crt", Tuple.Create<Func<byte[]>, Func<string, bool>>(card.ReadRootCACertificate, card.SaveRootCACertificate) },
			{ "rrn.crt", Tuple.Create<Func<byte[]>, Func<string, bool>>(card.ReadRrnCertificate, card.SaveRrnCertificate) },
		};
		card.InitReader();
		foreach (var c in certificates)
		{
			byte[] data = System.Text.Encoding.ASCII.GetBytes("certificate " + c.Key);
			File.WriteAllBytes(Path.Combine(dir, c.Key), data);
			string saved = Path.Combine(dir, "saved-" + c.Key);
			Assert.Equal(data, c.Value.Item1());
			Assert.True(c.Value.Item2(saved));
			Assert.Equal(data, File.ReadAllBytes(saved));
			// An empty file name is expected to make each save fail.
			Assert.False(c.Value.Item2(""));
		}
	}

	[Fact]
	public void VerifyPinAcceptsOnlyTheCardsPin()
	{
		card.InitReader();
		Assert.True(card.VerifyPin("1234"));
		Assert.False(card.VerifyPin("4321"));
		Assert.False(card.VerifyPin(""));
	}

	[Fact]
	public void IsEIDCardOnlyForIdentityCards()
	{
		card.InitReader();
		Assert.True(card.IsEIDCard());
		File.Delete(Path.Combine(dir, "identity.txt"));
		Assert.False(card.IsEIDCard());
	}

	[Fact]
	public void ReadersAreCountedListedAndSelected()
	{
		// Three names separated by semicolons give three readers, indexed from 0.
		Environment.SetEnvironmentVariable("EID_READERS", "Reader A;Reader B;Reader C");
		Assert.Equal(3, EIDCard.ReadersCount);
		Assert.Equal(new[] { "Reader A", "Reader B", "Reader C" }, EIDCard.ListReaders());
		card.InitReader(2);
		Assert.Equal(2, card.SelectedReader);
		card.SelectReader("Reader B");
		Assert.Equal(1, card.SelectedReader);
		card.SelectReader(0);
		Assert.Equal(0, card.SelectedReader);
		// Index 5 is out of range for three readers, so the selection becomes -1 and later reads
		// fail.
		card.SelectReader(5);
		Assert.Equal(-1, card.SelectedReader);
		Assert.False(card.ReadId());
	}

	[Fact]
	public void LibraryCallbacksRaiseCardEvents()
	{
		List<string> events = new List<string>();
		card.CardInserted += (s, e) => events.Add("inserted");
		card.CardActivated += (s, e) => events.Add("activated");
		card.CardError += (s, e) => events.Add("error " + EIDCard.GetErrorStr(e.Error));
		card.CardRemoved += (s, e) => events.Add("removed");
		card.CardWaiting += (s, e) => events.Add("waiting");
		card.CardInvalid += (s, e) => events.Add("invalid");
		card.InitReader();
		// With no SIS file the card is reported inserted and activated, then an error for the
		// missing file.
		Assert.False(card.ReadSisId());
		Assert.Equal(new[] { "inserted", "activated", "error The requested file is not on the card" }, events);

		events.Clear();
		// Removing the directory takes the card away: the two calls report removal and then a
		// no-card error.
		Directory.Delete(dir, true);
		Assert.False(card.ReadId());
		Assert.False(card.IsEIDCard());
		Assert.Equal(new[] { "removed", "error No card is in the reader" }, events);

		events.Clear();
		card.DoneReader();
		card.InitReader(false);
		Assert.Equal(new[] { "waiting" }, events);

		events.Clear();
		Directory.CreateDirectory(dir);
		// A directory with only an address file is expected to be seen as an inserted card that is
		// invalid.
		Write("address.txt", "street=Kerkstraat 1\n");
		card.DoneReader();
		card.InitReader(0);
		Assert.Equal(new[] { "inserted", "invalid" }, events);
	}

	[Fact]
	public void GetErrorStrForUnknownCode()
	{
		// The code is expected in lowercase hex with a 0x prefix: 31 gives 0x1f.
		Assert.Equal("Unknown error (0x1f)", EIDCard.GetErrorStr(31));
	}

	[Fact]
	public void CallsBeforeInitReaderFail()
	{
		Assert.False(card.ReadId());
		Assert.False(card.ReadSisId());
		Assert.False(card.ReadPicture());
		Assert.Null(card.ReadPictureBytes());
		Assert.Null(card.ReadRrnCertificate());
		Assert.False(card.SaveRrnCertificate(Path.Combine(dir, "x")));
		Assert.False(card.IsEIDCard());
		Assert.False(card.VerifyPin("1234"));
	}
}
