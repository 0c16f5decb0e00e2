/*
 * Stores the native server favorites service pointer passed to its constructor and exposes no
 * further members.
 */
namespace SteamLayerWrap
{
    public class ServerFavoritesServiceWrap
    {
        private unsafe Steam.ServerFavoritesService* _serverFavoritesService;

        public unsafe ServerFavoritesServiceWrap(Steam.ServerFavoritesService* serverFavoritesService)
        {
            this._serverFavoritesService = serverFavoritesService;
        }
    }
}
