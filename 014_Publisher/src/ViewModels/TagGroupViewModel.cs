/*
 * Named group of tag view models for binding; the collection starts empty and callers fill it.
 */
namespace Publisher.ViewModels
{
   using System.Collections.ObjectModel;

   using SharedResources.Mvvm;

   /// <summary>
   /// Defines tag groups.
   /// </summary>
   public class TagGroupViewModel : ViewModel
   {
      public string GroupName { get; set; }

      /// <summary>
      /// Created once in the constructor; only its contents change after that.
      /// </summary>
      public ObservableCollection<TagViewModel> Tags { get; private set; }

      public TagGroupViewModel()
      {
         this.Tags = new ObservableCollection<TagViewModel>();
      }

   }
}
