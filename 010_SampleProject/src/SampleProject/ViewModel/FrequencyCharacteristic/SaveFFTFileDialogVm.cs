/*
 * Dialog view model that lets the user pick which frequency measurements to save as files. One
 * selectable item is built per FrequencyData, with a default file name derived from that data.
 * Item check boxes and the tri-state IsAllSelect keep each other in step through a callback that
 * each item invokes when its selection changes, and IsEnableSave allows saving once any item is
 * selected. Save and Cancel only set DialogResult and close the window.
 */
using System;
using System.Collections.Generic;
using SolveRex.ViewModel;
using SampleProject.ViewModel.Dialogs;
using System.Linq;
using SampleProject.Model.Common;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Properties;

namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    public class SaveFFTFileDialogVm : DialogVmBase
    {
        public List<FFTFileSelectItem> FileSelectDatas { get; } = new List<FFTFileSelectItem>();
        /// <summary>
        /// isAllSelect is the check-all state, with null meaning mixed; isNextAllSelect holds the
        /// value being applied and differs from isAllSelect only while the IsAllSelect setter
        /// pushes that value into the items.
        /// </summary>
        private Boolean? isAllSelect = false;
        private Boolean? isNextAllSelect = false;

        public SaveFFTFileDialogVm(List<FrequencyData> datas)
        {
            SaveCommand = new DelegateCommand(SaveCommandExecute);
            CancelCommand = new DelegateCommand(CancelCommandExecute);

            foreach (FrequencyData saveData in datas)
            {
                // Each item calls back this dialog's ChangeSelectEvent method on every selection
                // change; items start unselected without firing it.
                FileSelectDatas.Add(new FFTFileSelectItem(saveData) { ChangeSelectEvent = ChangeSelectEvent });
            }

            OnPropertyChanged(() => IsEnableSave);
        }
        
        public string Title => Properties.Resources.FftFileSave;

        public bool DialogResult { get; private set; }

        
        public DelegateCommand SaveCommand { get; }

        
        public DelegateCommand CancelCommand { get; }

        public class FFTFileSelectItem : ViewModelBase
        {
            public delegate void ChangeSelect();

            public ChangeSelect ChangeSelectEvent { get; set; }

            public FrequencyData FrequencyData { get; }
            
            public FFTFileSelectItem(FrequencyData frequencyData)
            {
                FrequencyData = frequencyData;
                // The default name joins MeasurementTimeStr, the Axis resource text and
                // AmpSequenceNo with no separators.
                FileName = $"{FrequencyData.MeasurementTimeStr}{Properties.Resources.Axis}{FrequencyData.AmpSequenceNo}";
            }

            public string DataName => FrequencyData.DisplayName;

            private string fileName;
            public string FileName
            {
                get
                {
                    return fileName;
                }

                set
                {
                    fileName = value;
                    OnPropertyChanged(() => FileName);
                }
            }
            
            public string FileExtension => "fcd7";

            private Boolean isSelected = false;
            public Boolean IsSelected
            {
                get
                {
                    return isSelected;
                }

                set
                {
                    isSelected = value;
                    // The dialog is notified before this item's own PropertyChanged, so
                    // IsAllSelect and IsEnableSave can update first.
                    ChangeSelectEvent?.Invoke();
                    OnPropertyChanged(() => IsSelected);
                }
            }
        }

        /// <summary>
        /// True when at least one item is selected; it is notified from the constructor and on
        /// every run of the IsAllSelect setter, even when that value is unchanged.
        /// </summary>
        public bool IsEnableSave => FileSelectDatas.Where(f => f.IsSelected).Count() > 0;
        
        public Boolean? IsAllSelect
        {
            get
            {
                return isAllSelect;
            }

            set
            {
                if (isAllSelect != value)
                {
                    // Setting isNextAllSelect before the loop and isAllSelect after it makes the
                    // two differ during the loop, so the callback each item fires returns at once
                    // instead of recomputing and re-entering this setter midway. Null (mixed)
                    // leaves the items as they are.
                    isNextAllSelect = value;
                    if (value != null)
                    {
                        FileSelectDatas.ForEach(x => x.IsSelected = value.GetValueOrDefault());
                    }

                    isAllSelect = value;
                    OnPropertyChanged(() => IsAllSelect);
                }

                OnPropertyChanged(() => IsEnableSave);
            }
        }

        private void SaveCommandExecute(object obj)
        {
            DialogResult = true;
            CloseDialogWindow(this);
        }

        private void CancelCommandExecute(object obj)
        {
            DialogResult = false;
            CloseDialogWindow(this);
        }

        private void ChangeSelectEvent()
        {
            // Skips recomputation while the IsAllSelect setter is applying a bulk change.
            if (isNextAllSelect != isAllSelect)
            {
                return;
            }

            bool all_c = true;
            bool all_f = true;

            foreach (FFTFileSelectItem item in FileSelectDatas)
            {
                all_c = all_c && item.IsSelected;
                all_f = all_f && !item.IsSelected;
            }

            // All selected gives true, none selected gives false, and anything else gives null;
            // e.g. three items with one checked sets IsAllSelect to null without changing any
            // item.
            if (all_c)
            {
                IsAllSelect = true;
                return;
            }

            if (all_f)
            {
                IsAllSelect = false;
                return;
            }

            IsAllSelect = null;
        }
    }
}
