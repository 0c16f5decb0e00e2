/*
 * Holds one game server's details as plain read/write properties: name, ports, address, ping, game
 * directory, map, description, player counts, flags, version and tags. No setter validates its
 * value or checks it against another, so Players, MaxPlayers and BotPlayers can hold any
 * combination, and the string properties stay null until assigned. The matchmaking wrapper creates
 * one from a native server item when a server responds and passes it out through
 * ServerRespondedEventArgs.
 */
using System.Runtime.InteropServices;

namespace SteamLayerWrap
{
	public partial class GameServerItemWrap
	{
		private string _Name;
		private ushort _QueryPort;
		private ushort _ConnectionPort;
		private uint _IP;
		private int _Ping;
		private bool _HadSuccessfulResponse;
		private bool _DoNotRefresh;
		private string _GameDir;
		private string _Map;
		private string _Description;
		private int _Players;
		private int _MaxPlayers;
		private int _BotPlayers;
		private bool _RequirePassword;
		private bool _IsVACSecure;
		private uint _LastPlayedUnixTime;
		private int _ServerVersion;
		private string _Tags;

		public string Name
		{
			get { return _Name; }
			set { _Name = value; }
		}

		public ushort QueryPort
		{
			get { return _QueryPort; }
			set { _QueryPort = value; }
		}

		public ushort ConnectionPort
		{
			get { return _ConnectionPort; }
			set { _ConnectionPort = value; }
		}

		public uint IP
		{
			get { return _IP; }
			set { _IP = value; }
		}

		public int Ping
		{
			get { return _Ping; }
			set { _Ping = value; }
		}

		public bool HadSuccessfulResponse
		{
			// U1 makes this bool cross a native boundary as a single byte instead of the default
			// four-byte Win32 BOOL; DoNotRefresh, RequirePassword and IsVACSecure use the same
			// pattern.
			[return: MarshalAs(UnmanagedType.U1)]
			get { return _HadSuccessfulResponse; }
			[param: MarshalAs(UnmanagedType.U1)]
			set { _HadSuccessfulResponse = value; }
		}

		public bool DoNotRefresh
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get { return _DoNotRefresh; }
			[param: MarshalAs(UnmanagedType.U1)]
			set { _DoNotRefresh = value; }
		}

		public string GameDir
		{
			get { return _GameDir; }
			set { _GameDir = value; }
		}

		public string Map
		{
			get { return _Map; }
			set { _Map = value; }
		}

		public string Description
		{
			get { return _Description; }
			set { _Description = value; }
		}

		public int Players
		{
			get { return _Players; }
			set { _Players = value; }
		}

		public int MaxPlayers
		{
			get { return _MaxPlayers; }
			set { _MaxPlayers = value; }
		}

		public int BotPlayers
		{
			get { return _BotPlayers; }
			set { _BotPlayers = value; }
		}

		public bool RequirePassword
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get { return _RequirePassword; }
			[param: MarshalAs(UnmanagedType.U1)]
			set { _RequirePassword = value; }
		}

		public bool IsVACSecure
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get { return _IsVACSecure; }
			[param: MarshalAs(UnmanagedType.U1)]
			set { _IsVACSecure = value; }
		}

		/// <summary>
		/// Stored as an unsigned 32-bit number and never turned into a date here.
		/// </summary>
		public uint LastPlayedUnixTime
		{
			get { return _LastPlayedUnixTime; }
			set { _LastPlayedUnixTime = value; }
		}

		public int ServerVersion
		{
			get { return _ServerVersion; }
			set { _ServerVersion = value; }
		}

		public string Tags
		{
			get { return _Tags; }
			set { _Tags = value; }
		}
	}
}
