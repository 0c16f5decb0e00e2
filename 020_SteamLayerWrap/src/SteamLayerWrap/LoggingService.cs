/*
 * Static entry point that starts the SteamLayer logger through InitSteamLayerLogger.
 */
namespace SteamLayerWrap
{
	public partial class LoggingService
	{
		public static void Init()
		{
			InitSteamLayerLogger();
		}
	}
}
