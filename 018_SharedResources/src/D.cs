using System.Windows;

namespace SharedResources
{
    /// <summary>
    /// Short form of DependencyProperty.Register with the property and owner types as type
    /// arguments and no metadata.
    /// </summary>
    public static class D
    {
        public static DependencyProperty Register<TProperty, TOwner>(string name)
        {
            return DependencyProperty.Register(name, typeof(TProperty), typeof(TOwner));
        }
    }
}
