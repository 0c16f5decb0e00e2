using System;

namespace Utils.Fun
{
    /// <summary>
    /// A switch on the type of a value: Switch.Create(value).Case&lt;A&gt;(...).Case&lt;B&gt;(...).Default(...).
    /// The first case whose type the value has runs, and no later one; Default runs when none did.
    /// </summary>
    public static class Switch
    {
        public static Switch<T> Create<T>(T value)
        {
            return new Switch<T>(value);
        }
    }

    public class Switch<T>
    {
        private readonly T _value;
        private bool _handled;

        public Switch(T value)
        {
            _value = value;
        }

        public Switch<T> Case<TCase>(Action<TCase> action) where TCase : T
        {
            if (!_handled && _value is TCase)
            {
                _handled = true;
                action((TCase)(object)_value);
            }

            return this;
        }

        public void Default(Action<T> action)
        {
            if (!_handled)
            {
                _handled = true;
                action(_value);
            }
        }
    }
}
