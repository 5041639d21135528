namespace CalsaRia
{
    /// <summary>
    /// Interface languages, numbered as the INFO column of the language table gives them; the
    /// number is what the Language setting stores.
    /// </summary>
    public enum IM_Languages
    {
        Dutch = 1,
        English = 2,
        French = 3,
        German = 4
    }
}
