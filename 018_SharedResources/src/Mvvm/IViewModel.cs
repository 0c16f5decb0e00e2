namespace SharedResources.Mvvm
{
    /// <summary>
    /// A view model built over a model, as ViewModelCollection generates them.
    /// </summary>
    public interface IViewModel<TModel> where TModel : class
    {
    }
}
