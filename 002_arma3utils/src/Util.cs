namespace arma3_utils
{
    /// <summary>
    /// hash algorithm used for the check sums
    /// </summary>
    public enum hashSumType
    {
        sha256,
        md5,
    }

    /// <summary>
    /// definition of the mod folders to make use of this all over the place
    /// </summary>
    public enum arma3Packages : long
    {
        All = 0x0,
        Vanilla = 0x10,
        DLC_Zeus = Vanilla + 1,
        DLC_Kart = Vanilla + 2,
        DLC_Heli = Vanilla + 3,
        DLC_Mark = Vanilla + 4,
        Exp = 0x20
    }
}
