/*
 * Wraps one Parameter for editing, copying its config metadata at construction and exposing its
 * value through numeric input or a selection list. Both setters return early when nothing changes,
 * hand this item to UndoManager.Instance.Do while the old value still stands, write the new value,
 * raise ParamterChanged, then notify bindings. The selection maps display strings to values by
 * shared index between ParameterSelectionItems and Config.ParameterSelectionItemsValue.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using BlockEditor2.Model;
using SolveRex.ViewModel;

namespace BlockEditor2.ViewModel
{
    public class ParameterItem : ViewModelBase
    {
        private Parameter parameter;

        public ParameterItem(Parameter p)
        {
            parameter = p;

            ValueType = p.Config.ParameterType;

            
            Assort = p.Config.Assort;
            No = p.Config.No;
            Name = p.Config.Name;

            NumericMin = p.Config.NumericMin;
            NumericMax = p.Config.NumericMax;

            ParameterSelectionItems = p.Config.ParameterSelectionItems;
        }

        public int Assort { get; set; }
        public int No { get; set; }
        public string Name { get; set; }

        public ParametersConfig.ValueTypes ValueType { get; set; }

        public int Value
        {
            get
            {
                return parameter.Value;
            }
        }
        
        public Visibility ValueVisibility
        {
            get
            {
                return Visibility.Visible;
            }
        }

        public event Action ParamterChanged = null;

        public int NumericInputValue
        {
            get
            {
                return parameter.Value;
            }
            set
            {
                if(parameter.Value==value)
                {
                    return;
                }
                // Called before the write, so the undo record is made while the old value is still
                // in place.
                UndoManager.Instance.Do(this);

                parameter.Value = value;

                // Listeners run before the property notifications below.
                ParamterChanged?.Invoke();

                OnPropertyChanged(() => NumericInputValue);
                OnPropertyChanged(()=>Value);
            }
        }

        public long NumericMax { get; private set; }
        public long NumericMin { get; private set; }

        public List<string> ParameterSelectionItems { get; set; }

        public string ParameterSelectedItem
        {
            set
            {
                // With items "Off","On" and values 0,1, choosing "On" gives index 1 and writes 1;
                // a string not in the list gives -1 and the method returns with no change or
                // events.
                int index = ParameterSelectionItems.IndexOf(value);
                if (index >= 0)
                {
                    if (parameter.Value == parameter.Config.ParameterSelectionItemsValue[index])
                    {
                        return;
                    }
                    UndoManager.Instance.Do(this);
                    parameter.Value = parameter.Config.ParameterSelectionItemsValue[index];
                }
                else
                {
                    return;
                }
                ParamterChanged?.Invoke();

                OnPropertyChanged(() => ParameterSelectedItem);
                OnPropertyChanged(() => Value);
            }

            get
            {
                // Reverse lookup from value to label; the current value must appear in
                // ParameterSelectionItemsValue or the index is -1.
                var index = parameter.Config.ParameterSelectionItemsValue.IndexOf(parameter.Value);
                return ParameterSelectionItems[index];
            }
        }


        /// <summary>
        /// Refreshes all value bindings when Value has been changed from outside these setters.
        /// </summary>
        public void RaiseOnPropertyChanged()
        {
            OnPropertyChanged(() => ParameterSelectedItem);
            OnPropertyChanged(() => NumericInputValue);
            OnPropertyChanged(() => Value);

        }


    }
}
