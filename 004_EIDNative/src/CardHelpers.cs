using System;
using System.Diagnostics;
using System.Globalization;

namespace EIDNative {
	/// <summary>
	/// Finds the assembly's toolbox bitmap
	/// </summary>
	internal class resfinder {
	} //resfinder

	/// <summary>
	/// Error texts of the component
	/// </summary>
	public static class CardErrors {
		public const string CardErrorLibraryMissing = "The card reader library (BeidReader.dll) is missing.";
	} //CardErrors

	/// <summary>
	/// Writes the component's trace lines
	/// </summary>
	internal static class EIDDebug {
		public static void Trace(string message) {
			System.Diagnostics.Trace.WriteLine(message, "EIDNative");
		} //Trace
	} //EIDDebug

	/// <summary>
	/// Carries the error code of the CardError event
	/// </summary>
	public class EIDErrorEventArgs : EventArgs {
		public EIDErrorEventArgs(int error) {
			Error = error;
		}

		/// <summary>
		/// Error code reported by the reader library
		/// </summary>
		public int Error { get; private set; }
	} //EIDErrorEventArgs

	/// <summary>
	/// Turns a raw card date (yyyyMMdd) into the current culture's short date
	/// </summary>
	public static class CardDate {
		public static string ToString(string rawDate) {
			DateTime date;
			if (DateTime.TryParseExact(rawDate, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
				return date.ToString("d", CultureInfo.CurrentCulture);
			// Text that is no such date is passed on unchanged.
			return rawDate;
		} //ToString
	} //CardDate

	/// <summary>
	/// Looks up the ISO country code of a nationality written as a country name
	/// </summary>
	public class NationalityConverter {
		private static NationalityDictionary countries;

		/// <summary>
		/// Returns the two-letter ISO code, or an empty string for an unknown name
		/// </summary>
		public string GetISOCode(string nationality) {
			string code;
			if (nationality != null && Countries.TryGetValue(nationality.Trim().ToUpper(CultureInfo.InvariantCulture), out code))
				return code;
			return "";
		} //GetISOCode

		/// <summary>
		/// English and native country names of every region the framework knows
		/// </summary>
		private static NationalityDictionary Countries {
			get {
				if (countries == null) {
					NationalityDictionary d = new NationalityDictionary();
					d.Language("");
					foreach (CultureInfo ci in CultureInfo.GetCultures(CultureTypes.SpecificCultures)) {
						RegionInfo region;
						try {
							region = new RegionInfo(ci.Name);
						}
						catch (ArgumentException) {
							continue;
						}
						foreach (string name in new string[] { region.EnglishName, region.NativeName }) {
							if (!String.IsNullOrEmpty(name) && !d.ContainsKey(name.ToUpper(CultureInfo.InvariantCulture)))
								d.AddCountry(name, region.TwoLetterISORegionName);
						}
					}
					countries = d;
				}
				return countries;
			}
		} //Countries
	} //NationalityConverter

} //EIDNative
