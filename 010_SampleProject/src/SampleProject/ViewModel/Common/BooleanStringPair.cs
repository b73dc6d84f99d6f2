/*
 * A checkable filter entry that pairs a check state with display text. Changing the check state
 * notifies bindings and then raises FilterCheckStateChangeEvent so a listener can refilter.
 */
namespace SampleProject.ViewModel.Common
{
    /// <summary>チェックボックス付きの絞り込み項目（チェック状態と表示文字列）</summary>
    public class BooleanStringPair : ViewModelBase
    {
        private bool boolValue;

        public BooleanStringPair(bool boolValue, string stringValue)
        {
            this.boolValue = boolValue;
            this.String = stringValue;
        }

        /// <summary>チェック状態が変わったとき</summary>
        public event System.EventHandler FilterCheckStateChangeEvent;

        /// <summary>チェック状態</summary>
        public bool Bool
        {
            get { return this.boolValue; }
            set
            {
                // Setting the same value returns early, so neither the notification nor the event
                // fires.
                if (this.boolValue == value)
                {
                    return;
                }

                this.boolValue = value;
                this.OnPropertyChanged(() => this.Bool);
                this.FilterCheckStateChangeEvent?.Invoke(this, System.EventArgs.Empty);
            }
        }

        /// <summary>表示文字列</summary>
        public string String { get; set; }
    }
}
