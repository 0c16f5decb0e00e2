/*
 * Outcomes of Steam initialization, with Unknown first as the default value.
 */
namespace Publisher
{
    public enum SteamInitStatus
    {
        Unknown,
        Success,
        SteamIsNotRunning,
        SteamIsOffline,
        SteamInitializationFailed
    }
}
