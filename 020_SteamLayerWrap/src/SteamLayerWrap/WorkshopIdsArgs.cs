/*
 * Read-only event arguments for one page of workshop ID results: the IDs, their start offset, how
 * many came back and the overall total.
 */
using System;
using System.Collections.Generic;


namespace SteamLayerWrap
{
    public class WorkshopIdsArgs : EventArgs
    {
        private uint _total;
        private IEnumerable<ulong> _ids;
        private uint _startOffset;
        private int _resultCount;

        /// <summary>
        /// Values are stored as given. The ids sequence is kept by reference rather than copied, so
        /// changes to the underlying collection show through Ids.
        /// </summary>
        public WorkshopIdsArgs(uint total, IEnumerable<ulong> ids, uint start, int resCount)
        {
            _total = total;
            _ids = ids;
            _startOffset = start;
            _resultCount = resCount;
        }

        public uint TotalResultCount { get { return _total; } }
        public IEnumerable<ulong> Ids { get { return _ids; } }
        public uint StartOffet { get { return _startOffset; } }
        public int ResultCount { get { return _resultCount; } }
    }
}
