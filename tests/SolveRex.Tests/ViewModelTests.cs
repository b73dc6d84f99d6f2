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

            public int Count
            {
                get { return this.count; }
                set { this.count = value; this.OnPropertyChanged(() => this.Count); }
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
    }
}
