/*
 * Stores a few settings and saves or loads them as XML through XmlSerializer. Serialize writes an
 * instance to a path, replacing any existing file. Deserialize reads one back with DTDs ignored
 * and no resolver. The public properties are what the serializer reads and writes.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
namespace SyneFen
{
	[Serializable]
	public class Configuration
	{
	  private int	_Version;
	  private string	_StringItem;
	  private int	_IntItem;
		private string	_ExtLoc;
		private string	_ExtFile;

		/// <summary>
		/// XmlSerializer needs this public parameterless constructor, and any element missing from
		/// a file keeps these defaults. For example, IntItem stays -1.
		/// </summary>
		public Configuration()
		{
			_Version = 1;
			_StringItem = "";
			_IntItem = -1;
			_ExtLoc = "";
			_ExtFile = "";
		}
		public static void Serialize(string file,Configuration c)
		{
			XmlSerializer serializer = new XmlSerializer(c.GetType());
			// File.CreateText truncates an existing file or creates a new one.
			StreamWriter writer = File.CreateText(file);
			serializer.Serialize(writer,c);
			writer.Flush();
			writer.Close();
		}
		public static Configuration Deserialize(string file)
		{
			XmlSerializer serializer = new XmlSerializer(typeof(Configuration));
			// The file is closed also when a malformed file makes Deserialize throw.
			using (StreamReader reader = File.OpenText(file))
			{
				XmlReaderSettings settings = new XmlReaderSettings();
				// With DTDs ignored and a null resolver, the reader neither processes DTD content
				// nor fetches external resources.
				settings.DtdProcessing = DtdProcessing.Ignore;
				settings.XmlResolver = null;
				Configuration c = (Configuration)serializer.Deserialize(XmlReader.Create(reader, settings));
				return c;
			}

		}

		public int Version
		{
			set	
			{
				_Version = value; 
			}
			get	
			{
				return _Version;
			}
		}
		public string StringItem
		{
			set 
			{
				_StringItem = value; 
			}
			get	
			{
				return _StringItem;
			}
		}
		public int IntItem
		{
			set	
			{
				_IntItem = value;
			}
			get	
			{
				return _IntItem;
			}
		}
		public string ExtLoc
		{
			set	
			{
				_ExtLoc = value;
			}
			get	
			{
				return _ExtLoc;
			}
		}
		public string ExtFile	
		{
			set	
			{
				_ExtFile = value;
			}
			get	
			{
				return _ExtFile;
			}
		}

	}
}
