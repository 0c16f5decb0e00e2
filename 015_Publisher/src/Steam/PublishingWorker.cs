/*
 * Everything happens in one async call, PublishWorkshopItemAsync. The two public constructors
 * prepare it by filling a PublishDesc, either from a lite item for a content-only update or from a
 * full IPublishedItem. Stage by stage, the run then writes into that desc: the processors see
 * ContentPath set to the temporary copy, the checker may add a tag, and the measured size, the
 * preview file and a newly created ID are stored before UpdateAsync. After Started, any exception
 * sets the Failed state and is rethrown. The temporary root is deleted in the finally block, and
 * an error while deleting is only reported.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using SteamLayerWrap;
using Utils.IO;

namespace Publisher.Steam
{
    /// <summary>
    /// Publishes one item: copies its content to a temporary folder, runs the content processors
    /// on the copy, tags it for content review when the malicious-file check finds something,
    /// uploads the copy through the facade and removes the temporary folder again. Each stage is
    /// reported to the progress reporter.
    /// </summary>
    public class PublishingWorker : IPublishingWorker
    {
        private readonly IList<IModContentProcessor> _processors;
        private readonly PublishDesc _desc;
        private readonly string _contentPath;
        private readonly IPreviewImageGenerator _previewImageGenerator;
        private readonly IPublishingFacade _facade;
        private readonly IMaliciousFilesChecker _checker;
        private readonly IPublishProgressReporter _reporter;
        private readonly string _tempDir;
        /// <summary>
        /// True only for the lite-item constructor; it is handed to UpdateAsync unchanged.
        /// </summary>
        private readonly bool _contentOnly;
        private readonly bool _contributorItem;

        /// <summary>
        /// Updates the content (and change note) of an existing item, leaving its other data.
        /// </summary>
        public PublishingWorker(IEnumerable<IModContentProcessor> processors, PublishedItemLite item, string contentPath,
            IPublishingFacade facade, IMaliciousFilesChecker checker, IPublishProgressReporter reporter)
            : this(processors, new PublishDesc
            {
                PublishedId = item.SteamId,
                Name = item.ItemTitle,
                ChangeNotes = item.ChangeNotes,
                KeysToAdd = item.KeyValueTags.ToList()
            }, contentPath, null, facade, checker, reporter, null, true, false)
        {
        }

        /// <summary>
        /// Publishes the item with all its data; an item without a published ID is created first.
        /// </summary>
        public PublishingWorker(IEnumerable<IModContentProcessor> processors, IPublishedItem item, IPreviewImageGenerator previewImageGenerator,
            IPublishingFacade facade, IMaliciousFilesChecker checker, IPublishProgressReporter reporter, string tempDir)
            : this(processors, new PublishDesc
            {
                PublishedId = item.PublishedId,
                Name = item.Name,
                Desc = item.Description,
                ChangeNotes = item.ChangeNotes,
                Tags = item.GetTags().ToList(),
                Visibility = (int)item.Visibility,
                ContentSize = item.ContentSize,
                KeysToAdd = item.GetKeyValueTags().ToList()
            }, item.ContentFolder, previewImageGenerator, facade, checker, reporter, tempDir, false, item.IsContributorItem)
        {
        }

        /// <summary>
        /// The content-only path passes a null preview generator and a null temp dir, so no preview
        /// is made and the system temp path is used.
        /// </summary>
        private PublishingWorker(IEnumerable<IModContentProcessor> processors, PublishDesc desc, string contentPath, IPreviewImageGenerator previewImageGenerator,
            IPublishingFacade facade, IMaliciousFilesChecker checker, IPublishProgressReporter reporter, string tempDir, bool contentOnly, bool contributorItem)
        {
            // A null processor sequence means no processing; ToList takes a copy, so later changes
            // to the caller's sequence do not affect this run.
            _processors = (processors ?? Enumerable.Empty<IModContentProcessor>()).ToList();
            _desc = desc;
            _contentPath = contentPath;
            _previewImageGenerator = previewImageGenerator;
            _facade = facade;
            _checker = checker;
            _reporter = reporter;
            // A null, empty or whitespace-only tempDir falls back to the user's temp path.
            _tempDir = string.IsNullOrWhiteSpace(tempDir) ? Path.GetTempPath() : tempDir;
            _contentOnly = contentOnly;
            _contributorItem = contributorItem;
        }

        public async Task<PublishResult> PublishWorkshopItemAsync()
        {
            _reporter.SetState(PublishState.Started);
            // The "N" GUID format gives 32 hex digits without hyphens, so each run gets its own
            // folder name.
            var tempRoot = Path.Combine(_tempDir, "Publisher_" + Guid.NewGuid().ToString("N"));
            try
            {
                try
                {
                    Directory.CreateDirectory(tempRoot);
                }
                catch (Exception ex)
                {
                    throw new UnableToCreateTemporaryFolderException(ex, tempRoot);
                }

                _reporter.SetState(PublishState.CopyingToTempDirectory);
                var tempContent = Path.Combine(tempRoot, "content");
                try
                {
                    // The copy runs on the thread pool so the awaiting caller is not blocked while
                    // large content is copied.
                    await Task.Run(() => Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(_contentPath, tempContent));
                }
                catch (Exception ex)
                {
                    throw new PublishingCopyToTempDirFailedException(string.Format("Unable to copy '{0}' to '{1}'", _contentPath, tempContent), ex, tempRoot);
                }

                // ContentPath is set before the processors run, so they work on the copy and not
                // on the user's folder.
                _desc.ContentPath = tempContent;
                foreach (var processor in _processors)
                {
                    try
                    {
                        // Processors run in list order; the first one that throws stops the run,
                        // wrapped together with that processor.
                        processor.Process(_desc);
                    }
                    catch (Exception ex)
                    {
                        throw new ModProcessingException(ex, processor);
                    }
                }

                // The check runs after processing, on the processed copy, and the tag is added
                // only when it is not already there, so it never appears twice.
                if (_checker.CheckForMaliciousFiles(tempContent) && !_desc.Tags.Contains(TagNames.ContentReviewTagName))
                {
                    _desc.Tags.Add(TagNames.ContentReviewTagName);
                }

                // The size measured here replaces any size the item supplied.
                _desc.ContentSize = FileSystemUtils.MeasureDirectory(tempContent).Size;
                if (_previewImageGenerator != null)
                {
                    _desc.PrevFile = await _previewImageGenerator.CreatePreviewImageAsync(tempRoot);
                }

                _reporter.SetState(PublishState.PublishingToSteamWorkshop);
                try
                {
                    // An ID of 0 means the item does not exist yet; the created ID is stored so
                    // UpdateAsync targets it and the result reports it.
                    if (_desc.PublishedId == 0)
                    {
                        _desc.PublishedId = await _facade.CreateItemAsync();
                    }

                    // Progress<int> calls SetProgress on the synchronization context captured at
                    // this point, if there is one.
                    await _facade.UpdateAsync(_desc, new Progress<int>(_reporter.SetProgress), _contentOnly, _contributorItem);
                }
                catch (SteamAsyncOperationFailedException ex)
                {
                    // Only Steam async failures are wrapped; other exceptions reach the outer
                    // catch unchanged.
                    throw new WorkshopUpdateException(ex);
                }

                _reporter.SetCompleted(_desc.PublishedId);
                return new PublishResult(_desc.PublishedId);
            }
            catch (Exception)
            {
                _reporter.SetState(PublishState.Failed);
                // A bare throw keeps the original exception and its stack trace after Failed is
                // reported.
                throw;
            }
            finally
            {
                try
                {
                    // The Exists check covers runs that failed before the folder was created; the
                    // delete is recursive.
                    if (Directory.Exists(tempRoot)) Directory.Delete(tempRoot, true);
                }
                catch (Exception ex)
                {
                    // The cleanup error is reported instead of thrown, so it cannot hide the
                    // result or the exception already in flight.
                    _reporter.ReportCleanupError(new UnableToDeleteTemporaryFolderException(ex, tempRoot));
                }
            }
        }
    }
}
