/*
 * Response codes with explicit values; rNone, being zero, is the enum's default value.
 */
namespace SyneFen
{
	public enum
	ServiceRESP : int
	{
		r100 = 100,
		r101 = 101,
		r200 = 200,
		r201 = 201,
		r800 = 800,
		r809 = 809,
		r900 = 900,
		r901 = 901,
		r903 = 903,
		r904 = 904,
		rNone = 0,
		rError = 666
	}
}
