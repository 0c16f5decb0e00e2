/*
 * Drives one Workshop item update through the Steam facade, turning its event callbacks into
 * awaitable steps. InitializeAsync must run first: it creates the facade and both reset events,
 * subscribes the handlers and waits until Steam reports its init status. PublishAsync then
 * requests the item's details and waits for the received or failed callback to fill the title and
 * tag fields. It checks that the item is tagged as a mod, validates the content folder and hands
 * off to PublishingWorker.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using PublisherCmd.CLFx;
using Publisher;
using Publisher.Steam;
using SteamLayerWrap;
using Utils.Threading;

namespace PublisherCmd
{
    internal class NonInteractivePublisher
    {
        /// <summary>
        /// Static, so the status stored by the init callback is shared across instances, and
        /// InitializeAsync returns the latest one stored.
        /// </summary>
        private static SteamInitStatus _status;
        private string _itemName;
        private RequestIdentityWrap _request;
        private PublisherSteamFacade _publisherSteamFacade;
        private ulong _steamId;
        private AsyncManualResetEvent _steamInitializationEvent;
        private List<string> _tags;
        private AsyncManualResetEvent _ugcDetailRequestEvent;

        public async Task<SteamInitStatus> InitializeAsync()
        {
            _steamInitializationEvent = new AsyncManualResetEvent();
            _ugcDetailRequestEvent = new AsyncManualResetEvent();
            _publisherSteamFacade = new PublisherSteamFacade();
            _publisherSteamFacade.UgcDetailsFailed += PublisherSteamFacadeOnUgcDetailsFailed;
            _publisherSteamFacade.UgcDetailsReceived += PublisherSteamFacadeOnUgcDetailsReceived;
            _publisherSteamFacade.SteamInitialized += PublisherSteamFacadeOnPublisherSteamInitialized;

            _publisherSteamFacade.InitSteam();
            // Completes only when the SteamInitialized handler sets the event. If the facade never
            // raises it, this await does not finish.
            await _steamInitializationEvent.WaitAsync();

            return _status;
        }

        private void PublisherSteamFacadeOnPublisherSteamInitialized(object sender, SteamInitializedEventArgs e)
        {
            _status = e.Status;
            _steamInitializationEvent.Set();
        }

        public async Task PublishAsync(ulong steamId, string changeLog, string path)
        {
            _steamId = steamId;
            // Cleared so that a failed or non-matching details response leaves it null, which
            // triggers the DetailRequestFailed error below.
            _itemName = null;

            var checker = new MaliciousFilesChecker();
            var reporter = new ConsoleStatusReporter();
            // The returned request identity is kept so the received handler can tell this
            // request's callback apart from other details responses.
            _request = _publisherSteamFacade.RequestDetails(steamId);
            await _ugcDetailRequestEvent.WaitAsync();

            if (string.IsNullOrWhiteSpace(_itemName))
            {
                throw new TerminalErrorException(string.Format("Can't retrieve information about Workshop Item '{0}'.", steamId), ProgramExitCode.DetailRequestFailed);
            }

            // The tag checks use List.Contains, so they are case-sensitive: "mod" would not count.
            if (_tags == null || _tags.Count == 0 || !_tags.Contains("Mod"))
            {
                throw new TerminalErrorException("Only mods (Workshop item with Mod tag) can be updated by this tool.", ProgramExitCode.ModTagNotFound);
            }

            var structureValidator = new ModContentStructureValidator();

            // An item tagged "Campaign" is validated as a campaign, any other as a mod. Both still
            // need the Mod tag checked above.
            ArmaWorkshopItemType workshopItemType = (_tags.Contains("Campaign") ? ArmaWorkshopItemType.Campaign : ArmaWorkshopItemType.Mod);
            var validation = structureValidator.Validate(path, _tags, workshopItemType);
            if (!validation.IsValid)
            {
                // Only findings with Error severity stop publishing. An invalid result made up
                // only of lesser severities lets the upload continue.
                if (validation.Errors.Any(t => t.Severity == Severity.Error))
                {
                    throw new ValidationErrorException(validation.Errors);
                }
            }

            var processors = new List<IModContentProcessor>();
            processors.Add(new AddMetadataFileContentProcessor());

            var publishingWorker = new PublishingWorker(processors, new PublishedItemLite
            {
                SteamId = steamId,
                ContentPath = path,
                ChangeNotes = changeLog,
                ItemTitle = _itemName
            }, path, _publisherSteamFacade, checker, reporter);

            await publishingWorker.PublishWorkshopItemAsync();
        }

        private void PublisherSteamFacadeOnUgcDetailsFailed(object sender, PublishedFailedArgs publishedFailedArgs)
        {
            // Releases the waiting PublishAsync without setting a title, which it then reports as
            // a failed detail request.
            _ugcDetailRequestEvent.Set();
        }

        private void PublisherSteamFacadeOnUgcDetailsReceived(object sender, UGCDetailsArgs e)
        {
            // Title and tags are taken from the entry matching the requested id, even in a
            // response whose request id differs. The wait is released only for the matching
            // request.
            var info = e.List.FirstOrDefault(t => t.PublishedId == _steamId);
            if (info != null)
            {
                _itemName = info.Title;
                _tags = info.Tags;
            }

            if (e.RequestId.ID == _request.ID)
            {
                _ugcDetailRequestEvent.Set();
            }
        }

        private class ContentItemList : IContentItem
        {
            public ContentItemList(string path, ContentItemType type)
            {
                Path = path;
                Type = type;
            }

            public string Path { get; private set; }
            public ContentItemType Type { get; private set; }
        }
    }
}
