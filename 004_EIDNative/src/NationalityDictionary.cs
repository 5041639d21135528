/*
 * Maps country keys, uppercased under a culture chosen through Language, to string values.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace EIDNative {
	internal class NationalityDictionary: Dictionary<String, String> {
		private CultureInfo ci;

		public void AddCountry(string key, String value) {
			// Keys differing only in case collide, so Add throws ArgumentException.
			this.Add(key.ToUpper(ci), value);
		}

		public void Language(String lang) {
			ci = new CultureInfo(lang);
		} //Language

	} //NationalityDictionary

} //EIDNative
