// Stand-in for the Steam client's native API (steam_api), of which 011 calls SteamAPI_IsSteamRunning and
// SteamAPI_Shutdown. Here the client runs when a process named "steam" runs; this program holds no connection to
// it, so there is nothing to shut down.
using System.Diagnostics;

public static class steam_api {
    public static bool SteamAPI_IsSteamRunning() {
        return Process.GetProcessesByName("steam").Length > 0;
    }

    public static void SteamAPI_Shutdown() {
    }
}
