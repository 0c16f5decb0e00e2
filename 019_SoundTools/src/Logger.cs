/*
 * Gives the LibCommon logger a SoundTools type without adding any behavior.
 */
namespace SoundTools
{
	class Logger : LibCommon.Logger
	{
		public Logger() : base() { }
	}
}
