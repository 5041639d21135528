namespace EIDNative {
	/// <summary>
	/// Address data from the EID card
	/// </summary>
	public class Address {
		public string Street { get; set; }
		public string Zip { get; set; }
		public string Municipality { get; set; }

		/// <summary>
		/// Empties every field
		/// </summary>
		public void Clear() {
			Street = Zip = Municipality = null;
		} //Clear
	} //Address

	/// <summary>
	/// Identity data from the EID card
	/// </summary>
	public class Identity {
		public string BirthDate { get; set; }
		public string BirthLocation { get; set; }
		public string CardNumber { get; set; }
		public string ChipNumber { get; set; }
		public string DocumentType { get; set; }
		public bool ExtendedMinority { get; set; }
		public string FirstName1 { get; set; }
		public string FirstName2 { get; set; }
		public string Municipality { get; set; }
		public string Surname { get; set; }
		public string Nationality { get; set; }
		public string NationalityISO { get; set; }
		public string NationalNumber { get; set; }
		public string NobleCondition { get; set; }
		public string Sex { get; set; }
		public string ValidityDateBegin { get; set; }
		public string ValidityDateEnd { get; set; }
		public bool WhiteCane { get; set; }
		public bool YellowCane { get; set; }

		/// <summary>
		/// Empties every field
		/// </summary>
		public void Clear() {
			BirthDate = BirthLocation = CardNumber = ChipNumber = DocumentType = null;
			FirstName1 = FirstName2 = Municipality = Surname = Nationality = NationalityISO = null;
			NationalNumber = NobleCondition = Sex = ValidityDateBegin = ValidityDateEnd = null;
			ExtendedMinority = WhiteCane = YellowCane = false;
		} //Clear
	} //Identity

	/// <summary>
	/// Public data from the SIS card
	/// </summary>
	public class SISIdentity {
		public string BirthDate { get; set; }
		public string CaptureDate { get; set; }
		public string CardName { get; set; }
		public string CardNumber { get; set; }
		public string FirstName { get; set; }
		public string Initial { get; set; }
		public string Name { get; set; }
		public string Sex { get; set; }
		public string SocialSecurityNumber { get; set; }
		public string ValidityDateBegin { get; set; }
		public string ValidityDateEnd { get; set; }

		/// <summary>
		/// Empties every field
		/// </summary>
		public void Clear() {
			BirthDate = CaptureDate = CardName = CardNumber = FirstName = Initial = null;
			Name = Sex = SocialSecurityNumber = ValidityDateBegin = ValidityDateEnd = null;
		} //Clear
	} //SISIdentity

} //EIDNative
