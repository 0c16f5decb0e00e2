/*
 * Data holders describing a game server's rules: its mod list, its signature list, its difficulty
 * settings and its overflow flags. They also include event arguments that carry one server's data
 * together with its IP and query port. ServerModInfo can be filled from a native mod record or
 * left empty and populated through its setters. ServerDataWrap starts with empty lists and default
 * difficulty settings, so consumers can add to them at once. Boolean properties marshal as
 * one-byte values.
 */
using System;
using System.Collections.Generic;


using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
    public unsafe class ServerModInfo
    {
        int _hash;
        public int Hash { get { return _hash; } set { _hash = value; } }

        string _name;
        public string Name { get { return _name; } set { _name = value; } }

        ulong _pubId;
        public UInt64 PublishedId { get { return _pubId; } set { _pubId = value; } }

        bool _isRequiredByMission;
        public bool IsRequiredByMission { [return: MarshalAs(UnmanagedType.U1)] get { return _isRequiredByMission; } [param: MarshalAs(UnmanagedType.U1)] set { _isRequiredByMission = value; } }

        bool _isOptionalOnServer;
        public bool IsOptionalOnServer { [return: MarshalAs(UnmanagedType.U1)] get { return _isOptionalOnServer; } [param: MarshalAs(UnmanagedType.U1)] set { _isOptionalOnServer = value; } }

        public ServerModInfo()
        {

        }

        /// <summary>
        /// Copies only the hash, the name and the published ID from the native record.
        /// IsRequiredByMission and IsOptionalOnServer are not set here and stay false.
        /// </summary>
        public ServerModInfo(Steam.ServerProtocol.ServerModInfo* nativeInfo)
        {
            _hash = nativeInfo->_hash;
            // Reads the name starting at the first element of the native fixed-size character
            // buffer, so the native record must stay valid during this call.
            _name = UtilsCLI.Helpers.CharToString(&nativeInfo->_name[0]);
            _pubId = nativeInfo->_pubId;
        }
    }

    public class DifficultySettingsWrap
    {
        int _aiLevel;
        public int AiLevel { get { return _aiLevel; } set { _aiLevel = value; } }

        int _difficulty;
        public int Difficulty { get { return _difficulty; } set { _difficulty = value; } }

        Steam.ServerProtocol.EFlightModel _flightModel;
        public Steam.ServerProtocol.EFlightModel FlightModel { get { return _flightModel; } set { _flightModel = value; } }

        bool _isThFreeCamEnabled;
        public bool IsThirdPersonCameraEnabled { [return: MarshalAs(UnmanagedType.U1)] get { return _isThFreeCamEnabled; } [param: MarshalAs(UnmanagedType.U1)] set { _isThFreeCamEnabled = value; } }

        bool _isWeaponCrosshairEnabled;
        public bool IsWeaponCrosshairEnabled { [return: MarshalAs(UnmanagedType.U1)] get { return _isWeaponCrosshairEnabled; } [param: MarshalAs(UnmanagedType.U1)] set { _isWeaponCrosshairEnabled = value; } }
        
        /// <summary>
        /// Read-only and derived from FlightModel. It is true only for EGA_EXPERT and false for
        /// every other flight model, so setting FlightModel is the only way to change it.
        /// </summary>
        public Boolean IsAdvancedFlightModelEnabled { [return: MarshalAs(UnmanagedType.U1)] get { return FlightModel == Steam.ServerProtocol.EFlightModel.EGA_EXPERT ? true : false; } }

        public DifficultySettingsWrap() { }
    }

    public class ServerDataWrap
    {
        DLC _DLC;
        public DLC Dlc { get { return _DLC; } set { _DLC = value; } }

        List<ServerModInfo> _mods;
        public List<ServerModInfo> Mods { get { return _mods; } set { _mods = value; } }

        List<string> _signatures;
        public List<string> Signatures { get { return _signatures; } set { _signatures = value; } }

        DifficultySettingsWrap _difficulty;
        public DifficultySettingsWrap Difficulty { get { return _difficulty; } set { _difficulty = value; } }

        bool _isModListOveflowed;
        public bool IsModListOveflowed { [return: MarshalAs(UnmanagedType.U1)] get { return _isModListOveflowed; } [param: MarshalAs(UnmanagedType.U1)] set { _isModListOveflowed = value; } }

        bool _isSignatureListOverflowed;
        public bool IsSignatureListOverflowed { [return: MarshalAs(UnmanagedType.U1)] get { return _isSignatureListOverflowed; } [param: MarshalAs(UnmanagedType.U1)] set { _isSignatureListOverflowed = value; } }

        bool _expansionTerrain;
        public bool ExpansionTerrain { [return: MarshalAs(UnmanagedType.U1)] get { return _expansionTerrain; } [param: MarshalAs(UnmanagedType.U1)] set { _expansionTerrain = value; } }

        /// <summary>
        /// Mods, Signatures and Difficulty start non-null, but their setters accept null, so a
        /// replaced value can still be null. Dlc is not initialized here.
        /// </summary>
        public ServerDataWrap()
        {
            _mods = new List<ServerModInfo>();
            _signatures = new List<string>();
            _difficulty = new DifficultySettingsWrap();
        }
    }

    /// <summary>
    /// Event arguments that tie one server's parsed rules to the IP and query port identifying that
    /// server.
    /// </summary>
    public class ServerRulesRefreshCompletedEventArgs : EventArgs
    {
        int _ip;
        public int IP { get { return _ip; } set { _ip = value; } }

        int _queryPort;
        public int QueryPort { get { return _queryPort; } set { _queryPort = value; } }

        ServerDataWrap _serverData;
        public ServerDataWrap ServerData { get { return _serverData; } set { _serverData = value; } }
    }
}
