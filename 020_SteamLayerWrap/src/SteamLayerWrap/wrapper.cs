/*
 * Wraps a native statistics layer behind managed calls and copies native workshop file statistics
 * into a managed snapshot. StatisticsLayerWrap forwards each call straight to the native
 * StatisticsLayer pointer, caches one StatisticsIdManagerWrap per native id manager pointer, and
 * on disposal releases native state before disposing its managed handle wrapper.
 * SteamFileStatisticsWrap reads eight counters once at construction and then holds them as plain
 * settable properties.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

using UtilsCLI;
using Statistics;
using StatisticsLib;

namespace SteamLayerWrap
{
    public partial class StatisticsLayerWrap : IDisposable
    {
        /// <summary>
        /// Dereferenced without a null check by every forwarding method except ProcessAllEvents.
        /// </summary>
        private unsafe StatisticsLayer* _layer;
        private readonly NativeHandleWrapper _manager;
        /// <summary>
        /// Cached wrapper paired with _managerOld, the native pointer it was built from.
        /// </summary>
        private StatisticsIdManagerWrap _managerWrap;
        private unsafe IStatisticsIdManager* _managerOld;

        public unsafe void InitIdManagerAndConfig([MarshalAs(UnmanagedType.U1)] bool useStatConfigFile)
        {
            this._layer->InitIdManagerAndConfig(useStatConfigFile);
        }
        public unsafe void Simulate() 
        {
            this._layer->Simulate();
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public unsafe bool AreEventsEnabled() 
        {
            return this._layer->AreEventsEnabled();
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public unsafe bool AreEventsEnabledReset() 
        {
            return this._layer->AreEventsEnabledReset();
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public unsafe bool EnableEvents([MarshalAs(UnmanagedType.U1)] bool enable) 
        {
            return this._layer->EnableEvents(enable);
        }

        /// <summary>
        /// Reuses the cached wrapper while the native layer keeps returning the same id manager
        /// pointer; for example, two calls returning pointer P yield the same object, but a switch
        /// to Q builds a new wrapper and remembers Q. If the layer returns null, _managerOld stays
        /// null, so each call builds a fresh wrapper.
        /// </summary>
        public unsafe StatisticsIdManagerWrap GetIdManager()
        {
            IStatisticsIdManager* newManager = this._layer->GetIdManager();
            if (this._managerOld == null || newManager != this._managerOld || _managerWrap == null)
            {
                this._managerOld = newManager;
                _managerWrap = new StatisticsIdManagerWrap(newManager);
            }

            return _managerWrap;
        }

        /// <summary>
        /// Does nothing when _layer is null instead of dereferencing it.
        /// </summary>
        public unsafe void ProcessAllEvents(int timeoutInSeconds) 
        {
            if (this._layer != null)
                this._layer->ProcessAllEvents(timeoutInSeconds);
        }

        /// <summary>
        /// Releases native state only; _manager is left for Dispose(true) to handle.
        /// </summary>
        private void DestroyManaged()
        {
            this.ReleaseNative();
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if(disposing)
            {
                // The finally disposes _manager even if ReleaseNative throws, and it runs after
                // ReleaseNative, so native release always comes first.
                try
                {
                    this.ReleaseNative();
                }
                finally
                {
                    _manager.Dispose();
                }
            }
            else
                this.ReleaseNative();
        }

        public void Dispose()
        {
            Dispose(true);
            // Tells the runtime not to finalize this object, since cleanup has already run.
            GC.SuppressFinalize(this);
        }
    }

    public class SteamFileStatisticsWrap
    {
        private uint subscriptions, numUniqueSubscriptions, favorites, numUniqueFavorites, followers, numUniqueFollowers, numUniqueWebsiteViews, score;

        /// <summary>
        /// stats is dereferenced without a check and must be non-null; the values are copied once,
        /// so later native changes do not show here.
        /// </summary>
        public unsafe SteamFileStatisticsWrap(SteamFileStatistics* stats)
        {
            subscriptions = stats->m_nSubscriptions;
            numUniqueSubscriptions = stats->m_nUniqueSubscriptions;
            favorites = stats->m_nFavorites;
            numUniqueFavorites = stats->m_nUniqueFavorites;
            followers = stats->m_nFollowers;
            numUniqueFollowers = stats->m_nUniqueFollowers;
            numUniqueWebsiteViews = stats->m_nUniqueWebsiteViews;
            score = stats->m_nScore;
        }

        /// <summary>
        /// Leaves all eight counters at zero, to be filled through the setters.
        /// </summary>
        public SteamFileStatisticsWrap() {}

        public uint Subscriptions
        {
            get
            {
                return subscriptions;
            }
            set
            {
                subscriptions = value;
            }
        }
        public uint UniqueSubscriptions
        {
            get
            {
                return numUniqueSubscriptions;
            }
            set
            {
                numUniqueSubscriptions = value;
            }
        }
        public uint Favourites
        {
            get
            {
                return favorites;
            }
            set
            {
                favorites = value;
            }
        }
        public uint UniqueFavourites
        {
            get
            {
                return numUniqueFavorites;
            }
            set
            {
                numUniqueFavorites = value;
            }
        }
        public uint Followers
        {
            get
            {
                return followers;
            }
            set
            {
                followers = value;
            }
        }
        public uint UniqueFollowers
        {
            get
            {
                return numUniqueFollowers;
            }
            set
            {
                numUniqueFollowers = value;
            }
        }
        public uint UniqueWebsiteViews
        {
            get
            {
                return numUniqueWebsiteViews;
            }
            set
            {
                numUniqueWebsiteViews = value;
            }
        }
        public uint Score
        {
            get
            {
                return score;
            }
            set
            {
                score = value;
            }
        }
    }
}
