/*
 * Holds four editable social link strings for binding, each setter passing its backing field to
 * the base view model's SetValue. Reset returns all four to empty strings rather than null, so
 * bound fields show blank after clearing.
 */
using SharedResources.Mvvm;

namespace Publisher
{
    public class SocialLinksViewModel : ViewModel
    {
        private string _facebookLink;
        private string _youtubeLink;
        private string _twitterLink;
        private string _redditLink;

        public string FacebookLink
        {
            get { return _facebookLink; }
            set { SetValue(ref _facebookLink, value); }
        }

        public string YoutubeLink
        {
            get { return _youtubeLink; }
            set { SetValue(ref _youtubeLink, value); }
        }

        public string TwitterLink
        {
            get { return _twitterLink; }
            set { SetValue(ref _twitterLink, value); }
        }

        public string RedditLink
        {
            get { return _redditLink; }
            set { SetValue(ref _redditLink, value); }
        }

        public void Reset()
        {
            FacebookLink = "";
            YoutubeLink = "";
            TwitterLink = "";
            RedditLink = "";
        }
    }
}
