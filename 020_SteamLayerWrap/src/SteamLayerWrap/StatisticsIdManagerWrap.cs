/*
 * Holds a native statistics id manager pointer and rejects null at construction.
 */
namespace SteamLayerWrap
{
    using Steam;
    using System;

    public class StatisticsIdManagerWrap
    {
        private unsafe StatisticsLib.IStatisticsIdManager* _manager;

        public unsafe StatisticsIdManagerWrap(StatisticsLib.IStatisticsIdManager* manager)
        {
            if (manager == null)
            {
                throw new ArgumentNullException("manager");
            }
            this._manager = manager;
        }
    }
}
