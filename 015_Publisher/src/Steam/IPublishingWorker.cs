/*
 * Runs one workshop publish asynchronously and yields a PublishResult.
 */
using System.Threading.Tasks;

namespace Publisher.Steam
{
    public interface IPublishingWorker
    {
        Task<PublishResult> PublishWorkshopItemAsync();
    }
}
