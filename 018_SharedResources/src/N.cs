namespace SharedResources
{
    /// <summary>
    /// Creates the NotifyingProperty fields of view models: a name (the one change notifications
    /// and validation use) and a start value.
    /// </summary>
    public static class N
    {
        public static NotifyingProperty<T> Create<T>(string name, T value = default(T))
        {
            return new NotifyingProperty<T> { Name = name, Value = value };
        }
    }
}
