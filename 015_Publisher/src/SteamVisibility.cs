/*
 * Visibility setting of an item, as read from IPublishedItem.Visibility.
 */
namespace Publisher
{
    public enum SteamVisibility
    {
        Public,
        Friends,
        Private,
        Unlisted
    }
}
