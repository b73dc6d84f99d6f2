/*
 * Validates the name typed into the preset registering dialog. The constructor fills two lists:
 * names a preset may not take, and wave graphic parameter names already registered. The register
 * command rejects empty, reserved, axis-prefixed or whitespace-only names and asks before
 * overwriting an existing name. Only then does it set NameIsOk and close the dialog.
 */
using SolveRex;
using static SolveRex.MessageDialog;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Windows;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// プリセット登録ダイアログのViewModel
    /// </summary>
    public class PresetRegisteringDialogVm : DialogVmBase
    {
        /// <summary>
        /// 登録不可能な名前リスト
        /// </summary>
        public List<string> CanNotRegistPresetSettingNames { get; set; } = new List<string>();

        /// <summary>
        /// 登録済のプリセット設定一覧
        /// </summary>
        public List<string> RegistedPresetSettingNames { get; set; } = new List<string>();

        /// <summary>
        /// Both name lists are filled only here, so validation uses the manager's state from when
        /// the dialog was built.
        /// </summary>
        public PresetRegisteringDialogVm()
        {
            this.RegistPresetSettingCommand = new DelegateCommand(this.ExecuteRegistPresetSettingCommand);

            this.InitPresetDataNames();
        }

        /// <summary>
        /// ダイアログタイトル
        /// </summary>
        public string Title => Resources.ConditionsSave;

        /// <summary>
        /// OK（登録ボタン）のコマンド
        /// </summary>
        public DelegateCommand RegistPresetSettingCommand { get; set; }

        /// <summary>
        /// プリセット登録設定名
        /// </summary>
        public string RegistPresetSettingName { get; set; }
        /// <summary>
        /// Stays false on every rejected or cancelled attempt; it becomes true only just before the
        /// dialog closes with an accepted name.
        /// </summary>
        public bool NameIsOk { get; set; }

        /// <summary>
        /// 登録プリセット設定データ名一覧を初期化
        /// </summary>
        private void InitPresetDataNames()
        {
            // 同一型番であるか確認するため、選択軸のドライバを取得しておく
            List<ServoAmp> editDevices = new List<ServoAmp>();

            // A drive counts as selected if it is selected itself or any of its motors is. The
            // Contains checks stop a drive being added once per selected motor. The first entry
            // then serves as the reference drive.
            foreach (ServoAmp servoAmp in PanatermManager.Instance.EditDevices)
            {
                if (servoAmp.IsSelected)
                {
                    if (!editDevices.Contains(servoAmp))
                    {
                        editDevices.Add(servoAmp);
                    }
                }
                else
                {
                    foreach (Motor motor in servoAmp.Childs)
                    {
                        if (motor.IsSelected)
                        {
                            if (!editDevices.Contains(servoAmp))
                            {
                                editDevices.Add(servoAmp);
                            }
                        }
                    }
                }
            }

            // 選択軸の先頭を取得
            ServoAmp servoAmpHead = editDevices[0];

            // 同型番の登録済プリセット設定名を取得
            List<PresetDataInfo> presetDataInfos = PanatermManager.Instance.GetPresetDataInfoDB(servoAmpHead.ProductNo);
            // Labels of presets stored for the reference drive's product number become reserved
            // names.
            for (int i = 0; i < presetDataInfos.Count; i++)
            {
                this.CanNotRegistPresetSettingNames.Add(presetDataInfos[i].Label);
            }

            // BUGNO92 ドライバ間でプリセット名の重複
            foreach (ServoAmp servoAmp in PanatermManager.Instance.EditDevices)
            {
                // Every edit device, selected or not, is tested against the reference drive's wave
                // graphic parameter. On true, that drive's display name is reserved.
                if (servoAmp.GetWaveGraphicParameter(servoAmpHead.WaveGraphicParameter))
                {
                    this.CanNotRegistPresetSettingNames.Add(servoAmp.DisplayName); // 操作対象の名前=ドライバ名
                }
            }

            // 登録済のプリセット設定一覧を取得
            foreach (WaveGraphicParameter param in PanatermManager.Instance.WaveGraphicParameters)
            {
                // Duplicates are skipped. A name found here leads to an overwrite question, not a
                // rejection.
                if (!this.RegistedPresetSettingNames.Contains(param.WaveGraphicParameterName))
                {
                    this.RegistedPresetSettingNames.Add(param.WaveGraphicParameterName);
                }
            }
        }

        /// <summary>
        /// OK（登録ボタン）のコマンド
        /// </summary>
        private void ExecuteRegistPresetSettingCommand()
        {
            // Checks stop at the first failure, each with its own message. This test must come
            // first, because the whitespace check reads the name's Length.
            if (string.IsNullOrEmpty(this.RegistPresetSettingName))
            {
                this.ShowMessageDialog(Resources.MsgInputRegName, MessageTypes.Error);
                return;
            }

            // システム固有の名称の場合はエラー
            if (this.CanNotRegistPresetSettingNames.Contains(this.RegistPresetSettingName) || Regex.IsMatch(this.RegistPresetSettingName, "^" + Resources.Axis + @"\d+_"))
            {
                // Reached when the name is reserved, or starts with the Axis resource text, then
                // digits and an underscore, such as that text followed by "12_speed".
                this.ShowMessageDialog(Resources.MsgErrorCannotUseSpecifyName, MessageTypes.Error);
                return;
            }

            if (!this.CheckRegistPresetSettingName())
            {
                this.ShowMessageDialog(Resources.MsgErrorCannotUseSpaceName, MessageTypes.Error);
                return;
            }

            // 上書きする場合は再チェック
            if (this.RegistedPresetSettingNames.Contains(this.RegistPresetSettingName) && this.ShowMessageDialog(Resources.MsgConfirmOverWriteWavePreset, MessageTypes.Question) != MessageBoxResult.Yes)
            {
                // Any answer other than Yes keeps the dialog open with NameIsOk false.
                return;
            }

            this.NameIsOk = true;
            CloseDialogWindow(this);
        }

        /// <summary>
        /// 登録名がスペースのみでないかチェック
        /// </summary>
        private bool CheckRegistPresetSettingName()
        {
            bool result = false;
            var count = 0;        // スペースの数

            // For example, "  " gives a count of 2, equal to Length 2, so the result is false. "
            // a" gives 1 against 2, so the result is true.
            for (int i = 0; i < this.RegistPresetSettingName.Length; i++)
            {
                if (char.IsWhiteSpace(this.RegistPresetSettingName, i))
                {
                    count += 1;
                }
            }

            if (count != this.RegistPresetSettingName.Length)
            {
                // スペース以外の文字を含む場合は有効
                result = true;
            }

            return result;
        }
    }
}
