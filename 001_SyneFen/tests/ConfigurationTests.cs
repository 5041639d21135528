/*
 * Round-trip tests for Configuration. Each test takes a fresh temp file name from
 * Path.GetTempFileName, writes the file either with Configuration.Serialize or by hand, and then
 * checks what Configuration.Deserialize reads back.
 */
using System.IO;
using SyneFen;
using Xunit;

public class ConfigurationTests
{
	[Fact]
	public void FivePropertiesSurviveRoundTrip()
	{
		string file = Path.GetTempFileName();
		Configuration c = new Configuration { Version = 7, StringItem = "s", IntItem = 12, ExtLoc = "loc", ExtFile = "f.dat" };
		Configuration.Serialize(file, c);
		Configuration r = Configuration.Deserialize(file);
		Assert.Equal(new object[] { 7, "s", 12, "loc", "f.dat" }, new object[] { r.Version, r.StringItem, r.IntItem, r.ExtLoc, r.ExtFile });
	}

	[Fact]
	public void MissingElementKeepsDefault()
	{
		string file = Path.GetTempFileName();
		// Only Version is present in this file, so the test expects IntItem to keep -1 when its
		// element is missing.
		File.WriteAllText(file, "<?xml version=\"1.0\"?><Configuration><Version>3</Version></Configuration>");
		Configuration r = Configuration.Deserialize(file);
		Assert.Equal(3, r.Version);
		Assert.Equal(-1, r.IntItem);
	}

	[Fact]
	public void SerializeOverwritesExistingFile()
	{
		string file = Path.GetTempFileName();
		// The old content is longer than the new XML, so reading "new" back shows that Serialize
		// leaves no stale bytes after its own output.
		File.WriteAllText(file, new string('x', 4096));
		Configuration.Serialize(file, new Configuration { StringItem = "new" });
		Assert.Equal("new", Configuration.Deserialize(file).StringItem);
	}
}
