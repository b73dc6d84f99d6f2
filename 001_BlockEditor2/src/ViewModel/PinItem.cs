/*
 * Shows a pin's on/off state as an LED colour. State can only be written; setting it raises change
 * for LedColor, which reads Blue when true and Gray when false.
 */
using SolveRex.ViewModel;
using BlockEditor2.Model;

namespace BlockEditor2.ViewModel
{
    public class PinItem : ViewModelBase
    {
        private bool state;
        public bool State
        {
            set
            {
                state = value;
                OnPropertyChanged(()=>LedColor);
            }
        }

        public string LedColor
        {
            get
            {
                if (state)
                {
                    return "Blue";
                }
                else return "Gray";
            }
        }

        public string Name { get; set; }
        public string Description { get; set; }


    }
}
