namespace AddonBuilder
{
	/// <summary>
	///     The Steam user data.
	/// </summary>
	public class SteamUserData
	{
		#region Properties

		/// <summary>
		///     Gets or sets nick of the current Steam user.
		/// </summary>
		public string UserNick { get; set; }

		#endregion


		/// <summary>Gets or sets Steam ID of the current user.</summary>
		public ulong UserId { get; set; }
	}
}
