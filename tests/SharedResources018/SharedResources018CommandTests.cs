/*
 * Exercises the command types by calling Execute and CanExecute directly and counting runs. It
 * covers RelayCommand with and without a predicate, the typed ParamtericRelayCommand and
 * ParameterCommand, the untyped ParameterCommand, and Command, along with their null-action
 * checks.
 */
using System;
using SharedResources;
using Xunit;

namespace Tests.SharedResources018
{
    public class SharedResources018CommandTests
    {
        [Fact]
        public void RelayCommandRunsOnlyWhileItCanExecuteAndUpdateRequeries()
        {
            var enabled = false;
            var runs = 0;
            var changes = 0;
            var command = new RelayCommand(() => runs++, () => enabled);
            command.CanExecuteChanged += (s, e) => changes++;

            // Called while the predicate is false, so this run is skipped and runs stays 0.
            command.Execute(null);
            Assert.False(command.CanExecute(null));
            enabled = true;
            // Update raises CanExecuteChanged once; the following Execute then runs, giving runs 1
            // and changes 1.
            command.Update();
            command.Execute("ignored");

            Assert.Equal(1, runs);
            Assert.Equal(1, changes);
            // Without a predicate the command reports that it can execute.
            Assert.True(new RelayCommand(() => { }).CanExecute(null));
            Assert.Throws<ArgumentNullException>(() => new RelayCommand(null));
        }

        [Fact]
        public void ParametricCommandsPassTheTypedParameter()
        {
            string received = null;
            var relay = new ParamtericRelayCommand<string>(s => received = s, s => s != "no");
            Assert.False(relay.CanExecute("no"));
            // null passes the predicate because it differs from "no".
            Assert.True(relay.CanExecute(null));
            relay.Execute("yes");
            Assert.Equal("yes", received);
            // An int cannot be cast to string, so CanExecute throws instead of returning false.
            Assert.Throws<InvalidCastException>(() => relay.CanExecute(5));

            var total = 0;
            var typed = new ParameterCommand<int>(i => total += i);
            typed.Execute(2);
            // Arguments that are not an int, null included, are skipped without throwing, so only
            // the 2 is added.
            typed.Execute("not an int");
            typed.Execute(null);
            Assert.Equal(2, total);
            Assert.False(typed.CanExecute("x"));

            object untyped = "start";
            // The untyped command hands null through to its action.
            new ParameterCommand(o => untyped = o).Execute(null);
            Assert.Null(untyped);
        }

        [Fact]
        public void PlainCommandIgnoresItsParameter()
        {
            var runs = 0;
            var command = new Command(() => runs++);
            // Execute with no argument and with 42 both run the action, so the parameter has no
            // effect.
            command.Execute();
            command.Execute(42);
            Assert.Equal(2, runs);
            Assert.True(command.CanExecute(null));
            Assert.Throws<ArgumentNullException>(() => new Command(null));
        }
    }
}
