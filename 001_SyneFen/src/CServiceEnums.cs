/*
 * Integer command codes numbered from zero in declaration order, so inserting or reordering
 * members changes every later value.
 */
namespace SyneFen
{
	public enum
	ServiceCMD : int
	{
		CheckeID = 0,

		CheckeIDCity,
		CheckeIDMivinixRegistryDate,
		CheckeIDCityLicense,
		CheckeIDGetLastLogin,
		CheckeIDParentIdNeeded,
		CheckeIDGetScheduleOfWeek,
		CheckeIDGetScheduleOfToday,
		CheckeIDGetLibVersion,
		CheckeIDGetLatestIP,
		CheckeIDGetPreviousIP,
		CheckeIDLogOff,
		CheckeIDLogOn,
		CheckeIDValid,
		CheckeIDCreateAccount
	};
}
