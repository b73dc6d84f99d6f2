using System.Collections.Generic;
using SolveRex.ViewModel;
using Xunit;

namespace SolveRex.Tests
{
    /// <summary>
    /// The shared view-model base: change notification and commands (no WPF types needed).
    /// </summary>
    public class ViewModelTests
    {
        private class SampleVm : ViewModelBase
        {
            private int count;
            private string name;

            public int Count
            {
                get { return this.count; }
                set { this.count = value; this.OnPropertyChanged(() => this.Count); }
            }

            public string Name
            {
                get { return this.name; }
                set { this.SetProperty(ref this.name, value); }
            }

            public void RaiseByName(string propertyName) => this.OnPropertyChanged(propertyName);
        }

        private static List<string> Record(ViewModelBase vm)
        {
            var names = new List<string>();
            vm.PropertyChanged += (s, e) => names.Add(e.PropertyName);
            return names;
        }

        [Fact]
        public void ChangeNotificationNamesTheProperty()
        {
            var vm = new SampleVm();
            var names = Record(vm);

            vm.Count = 3;
            vm.RaiseByName("Other");
            vm.RaiseAllPropertyChanged();

            Assert.Equal(new[] { "Count", "Other", string.Empty }, names);
        }

        [Fact]
        public void SetPropertyNotifiesOnlyOnChange()
        {
            var vm = new SampleVm();
            var names = Record(vm);

            vm.Name = "a";
            vm.Name = "a";
            vm.Name = "b";

            Assert.Equal(new[] { "Name", "Name" }, names);
            Assert.Equal("b", vm.Name);
        }

        [Fact]
        public void CanExecuteAsksThePredicate()
        {
            bool allowed = false;
            var plain = new DelegateCommand(() => { }, () => allowed);
            var withParameter = new DelegateCommand(p => { }, p => (int)p > 0);

            Assert.False(plain.CanExecute(null));
            allowed = true;
            Assert.True(plain.CanExecute(null));
            Assert.True(withParameter.CanExecute(1));
            Assert.False(withParameter.CanExecute(0));
            Assert.True(new DelegateCommand(p => { }, (System.Func<object, bool>)null).CanExecute(null));
        }

        [Fact]
        public void ExecutePassesTheParameterUnlessDisabled()
        {
            var received = new List<object>();
            var command = new DelegateCommand(p => received.Add(p), false);

            command.Execute(5);
            command.IsEnabled = false;
            command.Execute(6);

            Assert.Equal(new object[] { 5 }, received);
        }

        [Fact]
        public void ExclusiveCommandDropsARepeatWhileRunning()
        {
            int runs = 0;
            var exclusive = new DelegateCommand(() => runs++);
            var shared = new DelegateCommand(() => runs += 10, false);

            exclusive.Execute(null);
            exclusive.Execute(null);
            shared.Execute(null);
            shared.Execute(null);

            Assert.Equal(21, runs);
        }

        [Fact]
        public void RaiseCanExecuteChangedNotifiesListeners()
        {
            var command = new DelegateCommand(() => { });
            int raised = 0;
            command.CanExecuteChanged += (s, e) => raised++;

            command.RaiseCanExecuteChanged();

            Assert.Equal(1, raised);
        }
    }
}
