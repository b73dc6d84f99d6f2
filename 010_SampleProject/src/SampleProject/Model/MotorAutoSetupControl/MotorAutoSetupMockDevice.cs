/*
 * Stands in for a servo amplifier so the motor auto-setup screens can run without hardware.
 * Parameter values live in an in-memory working list seeded by the constructor, with a second list
 * of copies playing the part of non-volatile memory. Reads and writes touch the working list,
 * GetDifferenceParameters compares the two lists by position, and WriteParameters makes the
 * working values the new stored values. Waveform and frequency-response results come from UTF-16
 * text files loaded with SetWaveGraphicData and SetFftData, which must run before
 * GetWaveGraphicData and GetFFTData can succeed. Most operations report failure by returning
 * false, and several sequence steps return fixed answers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using MotorAutoSetup.Model;

namespace SampleProject.Model.MotorAutoSetupControl
{
    /// <summary>
    /// MotorAutoSetup動作確認用モック
    /// </summary>
    public class MotorAutoSetupMockDevice
    {
        /// <summary>
        /// One parameter value keyed by the pair Assort and No; the mock looks entries up by
        /// matching both fields.
        /// </summary>
        public class ParameterValueSet
        {
            public int Assort { get; set; }
            public int No { get; set; }
            public Int64 Value { get; set; }

            /// <summary>
            /// Returns a separate instance so the stored-memory list can hold values that do not
            /// change when the working entry is edited.
            /// </summary>
            public ParameterValueSet Copy()
            {
                return new ParameterValueSet()
                {
                    Assort = this.Assort,
                    No = this.No,
                    Value = this.Value
                };
            }
        }

        /// <summary>
        /// Working parameter values, in constructor order; entries are only updated in place, never
        /// added or removed after construction.
        /// </summary>
        private List<ParameterValueSet> parameterValueSetList = new List<ParameterValueSet>();
        /// <summary>
        /// Simulated non-volatile copy of the working list, kept in the same order so entries can
        /// be paired by index.
        /// </summary>
        private List<ParameterValueSet> eepromValueSetList = new List<ParameterValueSet>();
        /// <summary>
        /// Filled only by SetWaveGraphicData and only ever appended to, so loading a second file
        /// adds its rows after the first.
        /// </summary>
        private List<MeasurementData> measurementDataList = new List<MeasurementData>();
        /// <summary>
        /// Filled only by SetFftData and, like the waveform list, only appended to.
        /// </summary>
        private List<FFTData> fftDataList = new List<FFTData>();
        public MotorAutoSetupMockDevice()
        {
            // Seeds 27 parameters; a key missing from this list can never be read or sent through
            // the single-parameter methods.
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 0, Value = 1 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 3, Value = 10 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 4, Value = 20 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 5, Value = 30 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 6, Value = 16 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 7, Value = 69 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 11, Value = 1 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 1, Value = 70 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 3, No = 23, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 2, Value = 80 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 30, Value = 90 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 0, No = 13, Value = 100 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 10, Value = 120 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 20, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 6, No = 15, Value = 140 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 3, No = 26, Value = 2 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 8, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 9, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 12, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 13, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 14, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 48, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 49, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 16, No = 3, Value = 768 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 18, No = 0, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 18, No = 44, Value = 0 });
            parameterValueSetList.Add(new ParameterValueSet() { Assort = 9, No = 21, Value = 0 });
            // Starting the stored list as copies means no differences are reported until a working
            // value is changed.
            foreach (ParameterValueSet p in parameterValueSetList)
            {
                ParameterValueSet q = p.Copy();
                eepromValueSetList.Add(q);
            }
        }

        /// <summary >
        /// パラメータ読込
        /// </summary >
        public bool ReadParameters(Parameters parameters)
        {
            try
            {
                // Pushes every working value into the caller's Parameters; any exception thrown by
                // SetValue makes the whole call return false, with earlier values already written.
                foreach (var p in this.parameterValueSetList)
                {
                    parameters.SetValue(p.Assort, p.No, p.Value);
                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }
        
        /// <summary >
        /// パラメータ転送
        /// </summary >
        public bool SendParameters(Parameters parameters)
        {
            ParametersConfig p = null;
            try 
            {
                // Only keys already in the working list are refreshed; keys the caller's
                // Parameters does not know are left at their current value.
                foreach (var v in this.parameterValueSetList)
                {
                    p = parameters.GetParameter(v.Assort, v.No);
                    if (p != null)
                    {
                        v.Value = p.Value;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary >
        /// パラメータ送信
        /// </summary >
        public bool SendParameter(ParametersConfig param)
        {
            try 
            {
                // Updates the first entry whose Assort and No both match and returns true; an
                // unknown key returns false with nothing changed.
                foreach (var p in this.parameterValueSetList)
                {
                    if (p.Assort == param.Assort && p.No == param.No)
                    {
                        p.Value = param.Value;
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary >
        /// パラメータ受信
        /// </summary >
        public bool ReadParameter(ParametersConfig param)
        {
            try
            {
                // Copies the matching working value into param; when no key matches, param is left
                // untouched and false is returned.
                foreach (var p in this.parameterValueSetList)
                {
                    if (p.Assort == param.Assort && p.No == param.No)
                    {
                        param.Value = p.Value;
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary >
        /// 波形グラフサンプリング開始シーケンス
        /// </summary >
        public bool StartWaveGraphic(WaveGraphics waveGraphics)
        {
            try
            {
                // Starting a sampling run needs no work in the mock, so it always succeeds.
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary >
        /// 波形グラフのサンプリングデータ取得
        /// </summary >
        public bool GetWaveGraphicData(WaveGraphics waveGraphics)
        {
            int count = 0;
            try
            {
                // サンプリングデータが1024ポイント内部メモリに保有されているかをチェック
                count = this.measurementDataList.Count;
                // Fewer than 1024 loaded samples, including the case where no file was loaded, is
                // reported as an invalid-parameter error.
                if (count < 1024)
                {
                    waveGraphics.NowStatus = WaveGraphics.Status.Error_Invalid_parameter;
                    return false;
                }

                // 計算データ値 設定
                waveGraphics.SamplingCycle = 125000;

                // サンプリングデータ内部変数保管
                waveGraphics.MeasurementDataList = this.measurementDataList;

                waveGraphics.NowStatus = WaveGraphics.Status.Compleated; // 測定完了                
                return true;            
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary >
        /// モックに波形グラフのサンプリングデータ設定
        /// </summary >
        public void SetWaveGraphicData(string fileName)
        {
            // Reads the file as UTF-16 text, one record per line.
            using (var sr = new System.IO.StreamReader(fileName, System.Text.Encoding.GetEncoding("UTF-16")))
            {
                string lineText;
                string[] items;
                while ((lineText = sr.ReadLine()) != null)
                {
                    // Comment-only, blank and single-field lines are skipped by GetGraphDataRecord
                    // before any tag test.
                    if (GetGraphDataRecord(lineText, out items))
                    {
                        if (items[0] == "WAVE GRAPH DATA")
                        {
                            int index = 0;
                            double dataA = 0;
                            double dataB = 0;
                            // Rows whose index is not an integer are dropped. A tagged row needs
                            // at least four fields, otherwise reading items[2] or items[3] throws
                            // out of this method.
                            if (int.TryParse(items[1], out index))
                            {
                                // A value that does not parse stays 0. The cast to int truncates
                                // toward zero, so 12.7 becomes 12 and -3.9 becomes -3.
                                double.TryParse(items[2], out dataA);
                                double.TryParse(items[3], out dataB);
                                var mdata = new MeasurementData(index, (int)dataA);
                                // The second column goes into the second slot of Values; the first
                                // slot is set through the constructor.
                                mdata.Values[1] = (int)dataB;
                                this.measurementDataList.Add(mdata);
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary >
        /// リニアオートセットアップ実行
        /// </summary >
        public bool ExeLinearAutoSetup(LinearAutoSetupData linearAutoSetup)
        {
            byte[] sendData;
            // Response frame of 17 bytes; only bytes 2, 4 and 5 are ever set, and all others stay
            // zero.
            byte[] recvData = new byte[17];   //リニアセットアップ応答データ
            
            // 送信バイト列解析処理部
            sendData = linearAutoSetup.GetSendData();
            
            // The first send byte selects the reply. For example, a code of 1 yields byte 2 = 2
            // and bytes 4 and 5 = 1, while a code of 0 leaves the whole frame zero. Codes other
            // than 0, 1, 2 and 4 set no response at all, yet the method still returns true.
            if (sendData[0] == 0) //停止による応答
            {
                recvData[2] = 0;
                linearAutoSetup.SetRecvData(recvData);             // コマンド受信
            }
            else if (sendData[0] == 1) //正常起動による応答
            {
                recvData[2] = 2;
                recvData[4] = 1;
                recvData[5] = 1;
                linearAutoSetup.SetRecvData(recvData);             // コマンド受信
            }
            else if (sendData[0] == 4) //正常起動による応答
            {
                recvData[2] = 2;
                linearAutoSetup.SetRecvData(recvData);             // コマンド受信
            }
            else if (sendData[0] == 2) //シーケンス実行中
            {
                recvData[2] = 2;
                linearAutoSetup.SetRecvData(recvData);             // コマンド受信
            }
            return true;
        }

        /// <summary >
        /// 動作周波数(PN電圧)取得
        /// </summary >
        public bool GetPNVoltage(FFTParameter fftParameter)
        {
            // Always reports a fixed value of 270.
            fftParameter.PNvoltage = 270;
            return true;
        }
        
        /// <summary >
        /// 周波数特性起動
        /// </summary >
        public bool StartFFT(FFTParameter fftParameter)
        {
            // Starting the measurement only moves the status to PrevFFT; no data is produced here.
            fftParameter.NowStatus = FFTParameter.Status.PrevFFT;
            return true;
        }
        
        /// <summary >
        /// 周波数特性データ取得
        /// </summary >
        public bool GetFFTData(FFTParameter fftParameter)
        {
            try
            {
                // 周波数特性データ用内部配列が4096個ほど保有しているか確認
                if (fftDataList.Count < 4096)
                {
                    fftParameter.NowStatus = FFTParameter.Status.Sampling;
                    return false;
                }

                // 外乱周波数データ用の内部変数の確認
                if (MotorAutoSetupManager.Instance.ServoAmp.FFTParameter.DiffAmplitude.Length < 4096 ||
                    MotorAutoSetupManager.Instance.ServoAmp.FFTParameter.DiffPhase.Length < 4096)
                {
                    fftParameter.NowStatus = FFTParameter.Status.Sampling;
                    return false;
                }
                // Passes the mock's own list instance, as GetWaveGraphicData does for waveforms.
                fftParameter.FFTdatas = this.fftDataList;
                
                fftParameter.NowStatus = FFTParameter.Status.Success;
                return true;
            }
            catch (Exception ex)
            {
                fftParameter.NowStatus = FFTParameter.Status.Sampling;
                return false;
            }
        }

        /// <summary >
        /// モックに周波数応答特性データ設定
        /// </summary >
        public void SetFftData(string fileName)
        {
            // Resets the shared FFT parameter before loading so OriginalOutput can be filled by
            // index below.
            MotorAutoSetupManager.Instance.ServoAmp.FFTParameter.DataInit(6.25e-05);
            using (var sr = new System.IO.StreamReader(fileName, System.Text.Encoding.GetEncoding("UTF-16")))
            {
                string lineText;
                string[] items;
                var diffAmplitudeList = new List<double>();
                var diffPhaseList = new List<double>();
                while ((lineText = sr.ReadLine()) != null)
                {
                    if (GetFftDataRecord(lineText, out items))
                    {
                        // A file mixes two record types. FREQ GRAPH DATA rows feed fftDataList and
                        // OriginalOutput, and FFT GRAPH DATA rows feed the difference amplitude
                        // and phase arrays.
                        if (items[0] == "FREQ GRAPH DATA")
                        {
                            int index = 0;
                            if (int.TryParse(items[1], out index))
                            {
                                // Uses double.Parse, unlike the waveform loader, so a malformed
                                // number throws out of SetFftData.
                                double inputValue = double.Parse(items[2]);
                                double outputValue = double.Parse(items[3]);
                                var lswField = items[4];
                                int lsw = 0;
                                // Only the last four characters of the fifth field are read as
                                // hexadecimal. For example, "0x12AB" gives "12AB", which is 4779.
                                // Fields of four characters or fewer drop the whole row.
                                if (lswField.Length > 4)
                                {
                                    lsw = int.Parse(lswField.Substring(lswField.Length - 4, 4), System.Globalization.NumberStyles.HexNumber);                                    
                                    var data = new FFTData(index, lsw) { Input = inputValue, Output = outputValue };
                                    this.fftDataList.Add(data);
                                    // File indices are 1-based, so row 1 fills slot 0. An index of
                                    // 0 or one past the array's size throws.
                                    MotorAutoSetupManager.Instance.ServoAmp.FFTParameter.OriginalOutput[index - 1] = outputValue;
                                }
                            }
                        }
                        else if (items[0] == "FFT GRAPH DATA")
                        {
                            int index = 0;
                            if (int.TryParse(items[1], out index))
                            {
                                // Columns 3 and 4 are appended in file order. The index is only
                                // checked for being an integer and does not control the position.
                                double dataA = double.Parse(items[3]);
                                double dataP = double.Parse(items[4]);
                                diffAmplitudeList.Add(dataA);
                                diffPhaseList.Add(dataP);
                            }
                        }
                    }
                }
                
                // The shared arrays are replaced only after the whole file is read. Their lengths
                // equal the number of FFT rows, which GetFFTData requires to be at least 4096.
                MotorAutoSetupManager.Instance.ServoAmp.FFTParameter.DiffAmplitude = diffAmplitudeList.ToArray();
                MotorAutoSetupManager.Instance.ServoAmp.FFTParameter.DiffPhase = diffPhaseList.ToArray();
            }
        }
        
        /// <summary >
        /// 周波数特性検出処理を行う
        /// </summary >
        public bool ExecFFT(FFTParameter fftParameter)
        {
            // Detection needs no work in the mock and always succeeds.
            return true;
        }
        
        /// <summary >
        /// 差分パラメータ取得
        /// </summary >
        public bool GetDifferenceParameters(DifferenceParameters diffParams)
        {
            try
            {
                // 不揮発性メモリの差分パラメータ リストを初期化
                diffParams.EepDifferenceParameterList.Clear();
                for (int i = 0; i < this.parameterValueSetList.Count; i++ )
                {
                    var v = this.parameterValueSetList[i];
                    // Pairing by index relies on both lists having the same order and length,
                    // which the constructor and WriteParameters keep.
                    var e = this.eepromValueSetList[i];
                    if (v.Value != e.Value)
                    {
                        // Takes name, range, unit and choices from the manager's parameter
                        // definitions. A key with no definition is skipped even when its values
                        // differ.
                        var p = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(v.Assort, v.No);
                        if (p != null)
                        {
                            // The new config carries the stored value as its value and the working
                            // value as DisplayValue. For example, stored 20 against working 25
                            // yields Value 20 and DisplayValue 25.
                            var ep = new ParametersConfig(p.Assort, p.No, p.Name, p.InputType == ParameterInputType.SelectInput ? ParametersConfig.InputTypes.Combo : ParametersConfig.InputTypes.None, p.Unit, e.Value,
                                p.Max, p.Min, p.SelectionItems.ToArray(), p.IncreaseValue, p.DecimalPlaces, p.Attribute) { DisplayValue = v.Value };
                            diffParams.SetParameters(ep);                            
                        }
                    }
                }
                
                // Returns true only when at least one difference was recorded. Matching values and
                // skipped keys both lead to false.
                if (diffParams.EepDifferenceParameterList.Count > 0)
                {
                    return true;
                }
                return false;       // 差分パラメータなし
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary >
        /// パラメータ不揮発性メモリ書込
        /// </summary >
        public bool WriteParameters(DifferenceParameters checkParams)
        {
            try
            {
                // Stores fresh copies, so later edits to the working list show up again as
                // differences until the next write.
                this.eepromValueSetList = this.parameterValueSetList.Select(p => p.Copy()).ToList();
                // After the write nothing differs, so the caller's pending difference list is
                // emptied.
                checkParams.EepDifferenceParameterList.Clear();
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        public bool IsValidBlockOpeFunc()
        {
            // Always reports the block operation function as unavailable.
            return false;
        }

        /// <summary>
        /// 一行データを解析
        /// </summary>
        /// <param name="lineText">一行文字列</param>
        /// <returns>true OK, false その他</returns>
        private bool GetGraphDataRecord(string lineText, out string[] items)
        {
            items = null;
            if (lineText == string.Empty)
            {
                return false;
            }
            // '#'以降の文字列は処理対象外です
            int p = lineText.IndexOf('#');
            // A line starting with '#' is skipped entirely; a later '#' cuts off the rest of the
            // line as a comment.
            if (p == 0)
            {
                lineText = string.Empty;
                return false;
            }
            else if (p > 0)
            {
                lineText = lineText.Substring(0, p);
            }
            // Fields are split on commas only, so surrounding spaces stay part of each field and
            // an exact tag match needs none. Any line without a comma is rejected.
            items = lineText.Split(new[] { ',' });
            if (items.Length < 2)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 一行データを解析
        /// </summary>
        /// <param name="lineText">一行文字列</param>
        /// <returns>true OK, false その他</returns>
        private bool GetFftDataRecord(string lineText, out string[] items)
        {
            items = null;
            if (lineText == string.Empty)
            {
                return false;
            }
            // '#'で始まる行は処理対象外です
            if (lineText.IndexOf('#') == 0)
            {
                lineText = string.Empty;
                return false;
            }
            // At least two fields are required here, yet the callers read up to items[4]. Shorter
            // FREQ or FFT rows therefore throw in SetFftData.
            items = lineText.Split(new[] { ',' });
            if (items.Length < 2)
            {
                return false;
            }
            return true;
        }
    }
}
