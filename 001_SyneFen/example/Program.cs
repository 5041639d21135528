using System;
using SyneFen;

namespace SyneFenExample
{
	/// <summary>
	/// Writes a Configuration to the file named on the command line, reads it back and prints it.
	/// </summary>
	public static class Program
	{
		public static int Main(string[] args)
		{
			if (args.Length != 1)
			{
				Console.WriteLine("usage: SyneFenExample <file.xml>");
				return 1;
			}
			Configuration c = new Configuration();
			c.Version = 2;
			c.StringItem = "example";
			c.IntItem = 42;
			c.ExtLoc = "/tmp";
			c.ExtFile = "ext.dat";
			Configuration.Serialize(args[0], c);
			Configuration r = Configuration.Deserialize(args[0]);
			Console.WriteLine("Version    : " + r.Version);
			Console.WriteLine("StringItem : " + r.StringItem);
			Console.WriteLine("IntItem    : " + r.IntItem);
			Console.WriteLine("ExtLoc     : " + r.ExtLoc);
			Console.WriteLine("ExtFile    : " + r.ExtFile);
			return 0;
		}
	}
}
