using System;
using System.Text;
using System.Drawing;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;

namespace EIDNative
    {
	[ToolboxBitmap(typeof(resfinder), "EIDNative.Images.beid.bmp")]
	[Description("Represents Belgian Electronic ID card")]
	public class EIDCard : Component {
		/// <summary>
		/// Holds the callbacks handed to the native layer; SetupEventHandlers fills it in every
		/// constructor, before any InitReader call passes it on.
		/// </summary>
		private ManagerData md = new ManagerData();		
		private int tag;
		/// <summary>
		/// Gates every read, save and selection call. It is set only after native initialisation
		/// returns without throwing, and DoneReader always clears it.
		/// </summary>
		private bool readerInit = false;
		private Image picture;		
		private Address address = new Address();
		private Identity identity = new Identity();
		private SISIdentity sisIdentity = new SISIdentity();
		private IContainer components;
		
		/// <summary>
		/// Default constructor
		/// </summary>
		public EIDCard() {
			InitializeComponent();
			SetupEventHandlers();
		} //EIDCard
		
		/// <summary>
		/// Container constructor
		/// </summary>
		/// <param name="container"><see cref="System.ComponentModel.IContainer"/>The IContainer that represents the container of the component.</param>
		public EIDCard(IContainer container) {
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			if(container != null) {
				// Registers with the container so the component is disposed along with its host.
				container.Add(this);
			}
			InitializeComponent();
			// Must run before InitReader so md already carries the callbacks when it reaches
			// native code.
			SetupEventHandlers();
		} //EIDCard

		/// <summary>
		/// Sets up the event processing methods
		/// </summary>
		protected void SetupEventHandlers() {
			md.CardActive = new ManagerProc(DoCardActive);
			md.CardInserted = new ManagerProc(DoCardInserted);
			md.CardInvalid = new ManagerProc(DoCardInvalid);
			md.CardRemoved = new ManagerProc(DoCardRemoved);
			md.CardWaiting = new ManagerProc(DoCardWaiting);
			md.Error = new ManagerErrorProc(DoError);
		} //SetupEventHandlers
		
		/// <summary>
		/// Clears all information received from EID card
		/// </summary>
		[Description("Clears all information received from EID card")]
		public void Clear() {
			Address.Clear();
			Identity.Clear();
			this.sisIdentity.Clear();
			// Drops the reference to the current photo without disposing the Image.
			Picture = null;
		} //Clear

		/// <summary>
		/// Gets or sets a value representing the photo from card owner EID card
		/// </summary>
		/// <value>Image object with card owner photo</value>
		[DefaultValue(null)]
		[Category("Identity")]
		[Description("Photo of the card owner")]
		public Image Picture {
			get {
				return picture;
			} //get
			set {
				picture = value;
			} //set
		} //Picture
			
		/// <summary>
		/// Gets a value representing the Address
		/// </summary>
		[Category("Identity")]
		[Description("Specifies the address data from EID card")]
		public Address Address {
			get {
				return this.address;
			}
		} //Address

        /// <summary>
        /// Gets a value representing the SIS public information
        /// </summary>
        [Category("Identity")]
		[Description("The SIS card public information")]
		public SISIdentity SISIdentity {
			get {
				return this.sisIdentity;
			}
		} //SISIdentity

		/// <summary>
		/// Gets or sets a value representing the tag object
		/// </summary>
		/// <remarks>The Tag property is provided for the convenience of developers.
		/// It can be used for storing additional data.</remarks>
		[DefaultValue(0)]
		[Description("Tag has no predefined meaning. The Tag property is provided for the convenience of developers")]
		public int Tag {
			get {
				return tag;
			} //get
			set {
				tag = value;
			} //set
		} //Tag

		/// <summary>
		/// Gets a value representing the Identity
		/// </summary>
		[Description("Specifies the identity data from EID card")]
		[Category("Identity")]
		public Identity Identity {
			get {
				return identity;
			} //get
		} //Identity

		/// <summary>
		/// Reads SISIdentity data from current card
		/// </summary>
		/// <returns>True if success</returns>
		/// <remarks>SiS card reading doesn't require validation</remarks>
		public bool ReadSisId() {
			bool result;
            // Cleared before the readerInit check, so old SIS data is gone even when this returns
            // false.
            this.sisIdentity.Clear();
			if (!readerInit)
				return false;
            SISRecord sr = new SISRecord();
            result = NativeMethods.ReadSISCard(sr);
            if (result) {
                this.sisIdentity.BirthDate = sr.birthDate;
                this.sisIdentity.CaptureDate = sr.captureDate;
                this.sisIdentity.CardName = sr.cardName;
                this.sisIdentity.CardNumber = sr.cardNumber;
                this.sisIdentity.FirstName = sr.firstName;
                this.sisIdentity.Initial = sr.initial;
                this.sisIdentity.Name = sr.name;
                this.sisIdentity.Sex = sr.sex;
                this.sisIdentity.SocialSecurityNumber = sr.socialSecurityNumber;
                this.sisIdentity.ValidityDateBegin = sr.validityDateBegin;
                this.sisIdentity.ValidityDateEnd = sr.validityDateEnd;
                return true;
            }
            return false;
		} //ReadSisId

		/// <summary>
		/// Reads Address and Identity data from current card
		/// </summary>
		/// <returns>True if success</returns>
		public bool ReadId() {
			RegionInfo region = null;
			bool success = false;
			// Both are cleared before the readerInit check, so a false result never leaves data
			// from an earlier card.
			address.Clear();
			identity.Clear();
			if (!readerInit)
				return false;
			EIDAddress eidAddress = new EIDAddress();
			EIDIdentity eidIdentity = new EIDIdentity();
			// The address is read first. If it fails, identity is not read and stays cleared. If
			// the address succeeds and identity then fails, the address stays filled although
			// false is returned.
			if (NativeMethods.ReadAddress(eidAddress)) {
				this.address.Street = eidAddress.street;
				this.address.Zip = eidAddress.zip;
				this.address.Municipality = eidAddress.municipality;
			}
			else
				return false;
			if (NativeMethods.ReadIDData(eidIdentity)) {
				identity.BirthDate = CardDate.ToString(eidIdentity.birthDate);
				identity.BirthLocation = eidIdentity.birthLocation;
				identity.CardNumber = eidIdentity.cardNumber;
				identity.ChipNumber = eidIdentity.chipNumber;
				identity.DocumentType = eidIdentity.documentType;
				identity.ExtendedMinority = eidIdentity.extendedMinority;
				identity.FirstName1 = eidIdentity.firstName1;
				identity.FirstName2 = eidIdentity.firstName2;
				identity.Municipality = eidIdentity.municipality;
				identity.Surname = eidIdentity.name;
				identity.Nationality = eidIdentity.nationality;
				// if nationality has not been passed correctly
				if (String.IsNullOrEmpty(identity.Nationality)) {
					region = new RegionInfo("BE");
					identity.Nationality = region.EnglishName;
					identity.NationalityISO = region.TwoLetterISORegionName;
				}
				else {
					// try to cast to ISO nationality - Belgium citizens
					if (identity.Nationality.Length < 4) {
						string countryCode = identity.Nationality;
						try {
							region = new RegionInfo(countryCode);
							success = true;
						}
						catch (ArgumentException) { // wrong culture
							success = false;
						}
						if (success) { // country ISO key
							// Stored with the casing read from the card, not normalised.
							identity.NationalityISO = countryCode;
							if (region != null)
								identity.Nationality = region.EnglishName;
						}
					}
					else { // try to decode nationality (foreigners)
						// Four or more characters are looked up by text. Only NationalityISO is
						// set here; Nationality keeps the raw card text.
						NationalityConverter converter = new NationalityConverter();
						identity.NationalityISO = converter.GetISOCode(identity.Nationality);
					}
				}
				identity.NationalNumber = eidIdentity.nationalNumber;
				identity.NobleCondition = eidIdentity.nobleCondition;
				identity.Sex = eidIdentity.sex;
				identity.ValidityDateBegin = CardDate.ToString(eidIdentity.validityDateBegin);
				identity.ValidityDateEnd = CardDate.ToString(eidIdentity.validityDateEnd);
				identity.WhiteCane = eidIdentity.whiteCane;
				identity.YellowCane = eidIdentity.yellowCane;
			}
			else
				return false;
			return true;
		} //ReadId

		/// <summary>
		/// Reads photo from current card
		/// </summary>
		/// <returns>True if success</returns>
		public bool ReadPicture() {
			if (!readerInit)
				return false;
			// A null buffer covers both a failed read and a zero-length photo.
			byte[] picbuf = ReadPictureBytes();
			if (picbuf != null) {
				MemoryStream ms = new MemoryStream(picbuf);
				// Writes the field directly. On a failed read the previous photo is kept, not
				// cleared. The stream stays open for the life of the image, as GDI+ needs.
				picture = Image.FromStream(ms);
			}
			else { 
                return false;
			}
			return true;
		} //ReadPicture

		/// <summary>
		/// Reads photo bytes from current card
		/// </summary>
		/// <returns>Byte array with photo</returns>
		public byte[] ReadPictureBytes() {
			EIDPicture picture = new EIDPicture();
			if (!readerInit)
				return null;
			if (NativeMethods.ReadPictureEx(picture)) {
				// A successful read with length 0 is reported the same as a failed read.
				if (picture.pictureLength == 0)
					return null;
				return picture.picture;
			}
            return null;
		} //ReadPictureBytes
        
		/// <summary>
		/// Initializes reader for reading
		/// </summary>
		/// <exception cref="EIDMissingException">BeidReader.dll missing</exception>
		public void InitReader() {
			//< default: use middleware, first reader
			try {
				// Only a missing library is translated into EIDMissingException. Any other
				// exception passes through and leaves readerInit unchanged.
				NativeMethods.InitReader(md);
				readerInit = true;
			}
			catch(System.DllNotFoundException) {
				readerInit = false;
				throw new EIDMissingException(CardErrors.CardErrorLibraryMissing);
			}
		} //InitReader

		/// <summary>
		/// Initializes reader for reading
		/// </summary>
		/// <exception cref="EIDMissingException">BeidReader.dll missing</exception>
		public void InitReader(int readerNumber) {
			try {
				NativeMethods.InitSelectedReader(md, readerNumber);
				readerInit = true;
			} catch(System.DllNotFoundException) {
				readerInit = false;
				throw new EIDMissingException(CardErrors.CardErrorLibraryMissing);
			} 
		} //InitReader

		/// <summary>
		/// Initializes reader for reading
		/// </summary>
		/// <exception cref="EIDMissingException">BeidReader.dll missing</exception>
		public void InitReader(bool supportMiddleware) {
			try {
				// true uses InitReader; false uses InitReaderEx.
				if (supportMiddleware)
					NativeMethods.InitReader(md);
				else
					NativeMethods.InitReaderEx(md);
				readerInit = true;
			} catch(System.DllNotFoundException) {
				readerInit = false;
				throw new EIDMissingException(CardErrors.CardErrorLibraryMissing);
			} 
		} //InitReader

		/// <summary>
		/// Initializes reader for reading
		/// </summary>
		/// <exception cref="EIDMissingException">BeidReader.dll missing</exception>
		public void InitReader(bool supportMiddleware, int readerNumber) {
			try {
				// true uses InitSelectedReader; false uses InitReaderEx, then selects the reader.
				if (supportMiddleware)
					NativeMethods.InitSelectedReader(md, readerNumber);
				else {
					NativeMethods.InitReaderEx(md);
					NativeMethods.SelectReader(readerNumber);
				}
				readerInit = true;
			} catch(System.DllNotFoundException) {
				readerInit = false;
				throw new EIDMissingException(CardErrors.CardErrorLibraryMissing);
			} 
		} //InitReader

		/// <summary>
		/// Selected smart card reader. If setting cardreader fails 'reader' index is '-1'.
		/// </summary>
		/// <param name="readerNumber">Reader number</param>
		public void SelectReader(int readerNumber) {
			// Does nothing when the reader is not initialised; check SelectedReader for the
			// result.
			if (!readerInit)
				return;
			NativeMethods.SelectReader(readerNumber);
		} //SelectReader
        
		/// <summary>
		/// Get selected reader
		/// </summary>
		/// <value>-1 if error</value>
        [Browsable(false)]
		public int SelectedReader {
			get {
				// Not gated by readerInit; the index comes straight from the native layer and is
				// -1 on error.
				return NativeMethods.GetSelectedReaderIndex();
			} //get
		} //SelectedReader

		/// <summary>
		/// Selects reader by name.
		/// </summary>
		/// <param name="readerName">Reader name</param>
		public void SelectReader(string readerName) {
			if (!readerInit)
				return;
			NativeMethods.SelectReaderByName(readerName);
		} //SelectReader

		/// <summary>
		/// Gets count of smart cards readers connected
		/// </summary>		
		public static int ReadersCount {
			get {
				// Static and needs no InitReader call.
				return NativeMethods.GetReadersCount();
			}
		} //ReadersCount

		/// <summary>
		/// Gets list of connected smart card readers
		/// </summary>
		/// <returns>String array with reader names</returns>
		public static string[] ListReaders() {
			return NativeMethods.ListReaders();
		} //ListReaders

		/// <summary>
		/// Closes reader after reading
		/// </summary>
		/// <exception cref="EIDMissingException">BeidReader.dll missing</exception>
		public void DoneReader() {
			// A second call, or a call before InitReader, does nothing.
			if (!readerInit)
				return;
			try {
				NativeMethods.DoneReader();
			} catch(System.DllNotFoundException) {
				throw new EIDMissingException(CardErrors.CardErrorLibraryMissing);
			} finally {
				// Runs even when the library is missing, so the component never stays marked as
				// initialised.
				readerInit = false;
			}
		} //DoneReader

		/// <summary>
		/// Calls CardInserted event handler 
		/// </summary>
		protected void DoCardInserted() {
			EventArgs e = new EventArgs();
			// Runs when the native layer invokes the callback stored in md. Subscribers are called
			// before the trace line is written.
			OnCardInserted(e);
			EIDDebug.Trace("Card inserted");
		} //DoCardInserted

		/// <summary>
		/// Calls CardActivated event handler 
		/// </summary>
		protected void DoCardActive() {
			EventArgs e = new EventArgs();
			OnCardActivated(e);
			EIDDebug.Trace("Card activated");
		} //DoCardActive
				
		/// <summary>
		/// Calls CardRemoved event handler
		/// </summary>
		protected void DoCardRemoved() {
			EventArgs e = new EventArgs();
			OnCardRemoved(e);
			EIDDebug.Trace("Card removed");
		} //DoCardRemoved

		/// <summary>
		/// Calls CardInvalid event handler
		/// </summary>
		protected void DoCardInvalid() {
			EventArgs e = new EventArgs();
			OnCardInvalid(e);
			EIDDebug.Trace("Card invalid");
		} //DoCardInvalid
		
		/// <summary>
		/// Calls CardWaiting event handler
		/// </summary>
		protected void DoCardWaiting() {
			EventArgs e = new EventArgs();
			OnCardWaiting(e);
			EIDDebug.Trace("Card waiting");
		} //DoCardWaiting

		/// <summary>
		/// Calls CardError event handler
		/// </summary>
		protected void DoError(int error) {
			NumberFormatInfo nfi = CultureInfo.CurrentCulture.NumberFormat;
			EIDErrorEventArgs errorArgs = new EIDErrorEventArgs(error);
			OnCardError(errorArgs);
			// Hexadecimal code, e.g. error 31 traces as "Card error 0x1F".
			EIDDebug.Trace(String.Format(nfi, "Card error 0x{0:X}", error));
		} //DoError
		
		/// <summary>
		/// Processes CardInserted event 
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnCardInserted(EventArgs e) {
			if (CardInserted != null) {
				CardInserted(this, e);
			}
		} //OnCardInserted

		/// <summary>
		/// Processes CardActivated event 
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnCardActivated(EventArgs e) {
			if (CardActivated != null) {
				CardActivated(this, e);
			}
		} //OnCardActivated
		
		/// <summary>
		/// Processes CardRemoved event
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnCardRemoved(EventArgs e) {
			if (CardRemoved != null) {
				CardRemoved(this, e);
			}
		} //OnCardRemoved

		/// <summary>
		/// Processes CardInvalid event
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnCardInvalid(EventArgs e) {
			if (CardInvalid != null) {
				CardInvalid(this, e);
			}
		} //OnCardInvalid

		/// <summary>
		/// Processes CardWaiting event
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnCardWaiting(EventArgs e) {
			if (CardWaiting != null) {
				CardWaiting(this, e);
			}
		} //OnCardWaiting

		/// <summary>
		/// Processes CardError event
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnCardError(EIDErrorEventArgs e) {
			if (CardError != null) {
				CardError(this, e);
			}
		} //OnCardError

		#region CERTIFICATES
		
		/// <summary>
		/// Saves authentication certificate into file
		/// </summary>
		/// <param name="fileName">Certificate file name</param>
		/// <returns>True is success</returns>
		public bool SaveAuthenticationCertificate(string fileName) {
			if (!readerInit)
				return false;
			// A null or empty name returns false without reaching the native call. The same rule
			// applies to the other Save methods.
			if (String.IsNullOrEmpty(fileName))
				return false;
			return NativeMethods.SaveAuthenticationCertificate(fileName);
		} //SaveAuthenticationCertificate

		/// <summary>
		/// Saves Citizen Authority's certificate into file
		/// </summary>
		/// <param name="fileName">Certificate file name</param>
		/// <returns>True is success</returns>
		public bool SaveCACertificate(string fileName) {
			if (!readerInit)
				return false;
			if (String.IsNullOrEmpty(fileName))
				return false;
			return NativeMethods.SaveCaCertificate(fileName);
		} //SaveCACertificate

		/// <summary>
		/// Saves non repudiation certificate into file
		/// </summary>
		/// <param name="fileName">Certificate file name</param>
		/// <returns>True is success</returns>
		public bool SaveNonRepudiationCertificate(string fileName) {
			if (!readerInit)
				return false;
			if (String.IsNullOrEmpty(fileName))
				return false;
			return NativeMethods.SaveNonRepudiationCertificate(fileName);
		} //SaveNonRepudiationCertificate

		/// <summary>
		/// Saves Root Citizen Authority's certificate into file
		/// </summary>
		/// <param name="fileName">Certificate file name</param>
		/// <returns>True is success</returns>
		public bool SaveRootCACertificate(string fileName) {
			if (!readerInit)
				return false;
			if (String.IsNullOrEmpty(fileName))
				return false;
			return NativeMethods.SaveRootCaCertificate(fileName);
		} //SaveRootCACertificate

		/// <summary>
		/// Saves RRN certificate into file
		/// </summary>
		/// <param name="fileName">Certificate file name</param>
		/// <returns>True is success</returns>
		public bool SaveRrnCertificate(string fileName) {
			if (!readerInit)
				return false;
			if (String.IsNullOrEmpty(fileName))
				return false;
			return NativeMethods.SaveRrnCertificate(fileName);
		} //SaveRrnCertificate

		/// <summary>
		/// Verifies if current card is EID - Identity card
		/// </summary>
		/// <returns>True if card is EID - Identity card</returns>
		public bool IsEIDCard() {
			if (!readerInit)
				return false;
			return NativeMethods.IsEIDCard();
		} //IsEIDCard

		/// <summary>
		/// Verifies EID PIN code
		/// </summary>
		/// <returns>True if verification is successful</returns>
		public bool VerifyPin(string pinValue) {
			if (!readerInit)
				return false;
			// A null or empty PIN returns false without being sent to the native layer.
			if (String.IsNullOrEmpty(pinValue))
				return false;

			return NativeMethods.VerifyPin(pinValue);
		} //VerifyPin

		/// <summary>
		/// Reads authentication certificate from card
		/// </summary>
		/// <returns>Byte buffer with certificate</returns>
		public byte[] ReadAuthenticationCertificate() {
			EIDCertificate certData = new EIDCertificate();
			if (!readerInit) {
				return null;
			}
			if (NativeMethods.ReadAuthenticationCertificate(certData)) {
				// A zero-length certificate is returned as null, the same as a failed read, so
				// callers cannot tell the two apart. All the certificate readers follow this rule.
				if (certData.certificateLength == 0) {
					return null;
				}
				else {
					return certData.certificate;
				}
			}
			else
				return null;
		} //ReadAuthenticationCertificate

		/// <summary>
		/// Read CA certificate from card
		/// </summary>
		/// <returns>Byte buffer with certificate</returns>
		public byte[] ReadCACertificate() {
			EIDCertificate certData = new EIDCertificate();
			if (!readerInit) {
				return null;
			}
			if (NativeMethods.ReadCaCertificate(certData)) {
				if (certData.certificateLength == 0) {
					return null;
				}
				else {
					return certData.certificate;
				}
			}
			else
				return null;
		} //ReadCACertificate

        /// <summary>
        /// Reads the non repudiation certificate from the card
        /// </summary>
        /// <returns>Byte buffer with certificate</returns>
        [Description("Reads the non repudiation certificate from the card")]
		public byte[] ReadNonRepudiationCertificate() {
			EIDCertificate certData = new EIDCertificate();
			if (!readerInit) {
				return null;
			}
			if (NativeMethods.ReadNonRepudiationCertificate(certData)) {
				if (certData.certificateLength == 0) {
					return null;
				}
				else {
					return certData.certificate;
				}
			}
			else
				return null;
		} //ReadNonRepudiationCertificate

        /// <summary>
        /// Read Root CA certificate from the card
        /// </summary>
		/// <returns>Byte buffer with certificate</returns>
        [Description("Read Root CA certificate from the card")]
		public byte[] ReadRootCACertificate() {
			EIDCertificate certData = new EIDCertificate();
			if (!readerInit) {
				return null;
			}
			if (NativeMethods.ReadRootCaCertificate(certData)) {
				if (certData.certificateLength == 0) {
					return null;
				}
				else {
					return certData.certificate;
				}
			}
			else
				return null;
		} //ReadRootCACertificate

        /// <summary>
        /// Reads RRN certificate from the card
        /// </summary>
		/// <returns>Byte buffer with certificate</returns>
        [Description("Reads RRN certificate from the card")]
		public byte[] ReadRrnCertificate() {
			EIDCertificate certData = new EIDCertificate();
			if (!readerInit) {
				return null;
			}
			if (NativeMethods.ReadRrnCertificate(certData)) {
				if (certData.certificateLength == 0) {
					return null;
				}
				else {
					return certData.certificate;
				}
			}
			else
				return null;
		} //ReadRrnCertificate
		#endregion
		
		/// <summary>
		/// Gets error description
		/// </summary>
		/// <param name="error">Error code</param>
		/// <returns>Error message text</returns>
		public static string GetErrorStr(int error) {
			StringBuilder sb = new StringBuilder(256);
			// FROM_SYSTEM | IGNORE_INSERTS | ARGUMENT_ARRAY
			if (NativeMethods.FormatMessage(0x3200, new HandleRef(null, IntPtr.Zero), error, 0, sb, sb.Capacity + 1, new HandleRef(null, IntPtr.Zero)) == 0)
				return "Unknown error (0x" + Convert.ToString(error, 16) + ")";			
			// Trims trailing whitespace, line breaks, control characters and periods, e.g. "The
			// device is not ready.\r\n" becomes "The device is not ready". If every character
			// matches, the result is an empty string.
			int len = sb.Length;
			while (len > 0) {
				char c = sb[len - 1];
				if (c > ' ' && c != '.')
					break;
				len--;
			}
			return sb.ToString(0, len);
		} //GetErrorStr

		/// <summary>
		/// Occurs when the card is inserted into cardreader
		/// </summary>
		[Description("Occurs when the card is inserted into cardreader")]
		[Category("Options")]
		[Browsable(true)]
		public event EventHandler CardInserted;

		/// <summary>
		/// Occurs when the card is removed from the cardreader
		/// </summary>
		[Browsable(true)]
		[Category("Options")]
		[Description("Occurs when the card is removed from the cardreader")]
		public event EventHandler CardRemoved;

		/// <summary>
		/// Occurs when the unknown card is inserted into cardreader
		/// </summary>
		[Description("Occurs when the unknown card is inserted into cardreader")]
		[Category("Options")]
		[Browsable(true)]
		public event EventHandler CardInvalid;

		/// <summary>
		/// Occurs when the cardreader waiting for response from card
		/// </summary>
		[Browsable(true)]
		[Description("Occurs when the cardreader waiting for response from card")]
		[Category("Options")]
		public event EventHandler CardWaiting;

		/// <summary>
		/// Occurs when the card is activated
		/// </summary>
		[Description("Occurs when the card is activated")]
		[Browsable(true)]
		[Category("Options")]
		public event EventHandler CardActivated;

		/// <summary>
		/// Triggered when the card reading error occurs
		/// </summary>
		[Browsable(true)]
		[Description("Triggered when the card reading error occurs")]
		[Category("Options")]
		public event EventHandler<EIDErrorEventArgs> CardError;

		/// <summary>
		/// Releases the resources used by the component
		/// </summary>
		/// <param name="disposing">True to release managed resources</param>
		protected override void Dispose(bool disposing) {
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				// In finally, so the base component is disposed even if disposing the container
				// throws. The native reader is not closed here; DoneReader does that.
				base.Dispose(disposing);
			}
		} //Dispose

		private void InitializeComponent() {
			components = new Container();
		} //InitializeComponent
       
	} //EIDCard

} //EIDNative
