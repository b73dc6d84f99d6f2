/*
 * Lets the user pick one parameter preset by name from the manager's four preset dictionaries and
 * reports whether a preset was applied. The constructor merges the keys of all four dictionaries
 * into PresetNames, with each name kept once. The selection starts from the name last chosen on
 * the gain tuning page. SelectedPresetParameters looks the current name up in the dictionaries in
 * a fixed order. Apply and Cancel both set IsAppliedPreset and then call CloseDialogWindow, which
 * the showing window must bind before either command runs.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using SolveRex.ViewModel;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.ViewModel.Dialogs
{
    /// <summary>
    /// パラメータプリセット設定ダイアログのViewModel
    /// ※既定・登録済み・ファイルのプリセットから1つ選んで適用する
    /// </summary>
    public class ParameterPresetSettingDialogVm : DialogVmBase
    {
        private string selectedPresetName;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ParameterPresetSettingDialogVm()
        {
            var manager = PanatermManager.Instance;
            // Distinct keeps the first occurrence. A name that is both a default and a registered
            // preset is listed once, at the place of the default entry.
            foreach (var name in manager.PresetParameterDefaultDatas.Keys
                .Concat(manager.PresetParameterDatas.Keys)
                .Concat(manager.PresetParameterFavariteDatas.Keys)
                .Concat(manager.PresetParameterFileDatas.Keys)
                .Distinct())
            {
                this.PresetNames.Add(name);
            }

            // The field is set directly, not through the property, so no change notice is raised
            // while the object is being built.
            this.selectedPresetName = manager.SelectedPresetParameterNameOnGainTuningPage;
            this.ApplyCommand = new DelegateCommand(this.ExecuteApplyCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
        }

        /// <summary>
        /// プリセット名の一覧
        /// </summary>
        public ObservableCollection<string> PresetNames { get; } = new ObservableCollection<string>();

        /// <summary>
        /// 選択中のプリセット名
        /// </summary>
        public string SelectedPresetName
        {
            get { return this.selectedPresetName; }
            set
            {
                this.selectedPresetName = value;
                this.OnPropertyChanged(() => this.SelectedPresetName);
                // SelectedPresetParameters is computed from the name on every read, so it has to
                // be announced again whenever the name changes.
                this.OnPropertyChanged(() => this.SelectedPresetParameters);
            }
        }

        /// <summary>
        /// 選択中のプリセットのパラメータ
        /// </summary>
        public List<Parameter> SelectedPresetParameters
        {
            get
            {
                var manager = PanatermManager.Instance;
                // The first dictionary that holds the name wins, in this order: default,
                // PresetParameterDatas, PresetParameterFavariteDatas, file. For example, a name
                // found in both PresetParameterDatas and the file dictionary returns the
                // PresetParameterDatas list.
                foreach (var datas in new[] { manager.PresetParameterDefaultDatas, manager.PresetParameterDatas, manager.PresetParameterFavariteDatas, manager.PresetParameterFileDatas })
                {
                    if (this.selectedPresetName != null && datas.TryGetValue(this.selectedPresetName, out var parameters))
                    {
                        return parameters;
                    }
                }

                // A null name, or a name found in none of the dictionaries, gives a new empty
                // list, never null.
                return new List<Parameter>();
            }
        }

        /// <summary>
        /// プリセットを適用したか
        /// </summary>
        public bool IsAppliedPreset { get; private set; }

        public DelegateCommand ApplyCommand { get; private set; }

        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>
        /// A null or empty name closes the dialog with IsAppliedPreset false, with the same outcome
        /// as Cancel.
        /// </summary>
        private void ExecuteApplyCommand()
        {
            // 選択がなければ適用しない
            this.IsAppliedPreset = !string.IsNullOrEmpty(this.SelectedPresetName);
            // The delegate is called without a null check, so it must already be assigned.
            this.CloseDialogWindow(this);
        }

        private void ExecuteCancelCommand()
        {
            this.IsAppliedPreset = false;
            this.CloseDialogWindow(this);
        }
    }
}
