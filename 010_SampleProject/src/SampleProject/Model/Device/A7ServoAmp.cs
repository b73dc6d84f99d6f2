/*
 * Models one servo amplifier reached through an ICom link. It brings the amplifier and its single
 * A7Motor child online from live reads, or offline from saved identifiers, using a parameter
 * database keyed by product number. It also polls status and alarms, authenticates the serial
 * link, reboots the amp, and runs frequency-response and wave-graphic measurements. Nearly every
 * operation builds a command object, sends it through base.Comm.SendCommand and copies reply
 * fields into the amp's state, so a null Comm or a false send is treated as failure.
 * Authentication stores an encryption object on the A7SerialCom, ExecuteUnauthReq clears it, and
 * UpdateOnlineState aborts a reconnect when authentication fails.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using SolveRex;
using EncryptionLib;
using CyleVik;
using CyleVik.Models;
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Drivers.WELVAREX7.A7Command;
using ComApplyWhiteNoise = SampleProject.Drivers.WELVAREX7.A7Command.ComApplyWhiteNoise;
using ComBulkReadArray = SampleProject.Drivers.WELVAREX7.A7Command.ComBulkReadArray;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Alarm;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.DeviceInformation.EncoderInfo;
using SampleProject.Model.DeviceInformation.FirmwareVersionInfo;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.ProjectFile;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Utility;
using SampleProject.ViewModel;
using SampleProject.ViewModel.WaveGraphic;
using Settings = SampleProject.Properties.Settings;
using SampleProject.Drivers.PANATERM7.A7Command;

namespace SampleProject.Model.Device
{
	/// <summary>
	/// Overrides the device-specific operations of ServoAmp; instances always report IsA6 as false.
	/// </summary>
	public class A7ServoAmp : ServoAmp
	{
		/// <summary>
		/// The version, encoder, amp-info and drive-recorder helpers receive delegates rather than
		/// values, so the link and product number are resolved each time a delegate is invoked, not
		/// fixed here.
		/// </summary>
		public A7ServoAmp(ICom com) : base(com)
		{
			this.IsA6 = false;
			this.VersionInfo = new A7FirmwareVersionInfo(new Func<ICom>(base.GetCom));
			this.EncoderInfo = new A7EncoderInfo(new Func<ICom>(base.GetCom));
			this.AlarmAndWarnings = new AlarmAndWarningsInfo(this.alarmListLength, this.simultaneousAlarmListLength);
			this.AmpInfo = new A7AmpInfo(new Func<ICom>(base.GetCom), new Func<string>(this.GetProductNo));
			this.DriveRecorder = new DriveRecorder.DriveRecorder(new Func<ICom>(base.GetCom), new Func<string>(this.GetProductNo), new Func<int>(this.GetSequenceNo), new Func<string>(this.GetProductNo), new Func<Parameter, long, ParameterWriteResult>(this.WriteParameterToRAMAndROMSingle));
			ICom comm = base.Comm;
			// Comm is null when the amp is created for offline use, so no subscription is made
			// here; UpdateOnlineState subscribes on the new link after a reconnect.
			if (comm != null)
			{
				comm.ConnectionChanged += new Action<object, int>(this.OnConnectionChaned);
			}
			// Field initializers run before any constructor body, so reloadParameterList is
			// already filled when the filter is built from it.
			this.CreateReloadParameterFilter();
		}

		/// <summary>
		/// Stored in ProductNo by UpdateForOnline when the product-number read fails, so the
		/// previous value does not survive a failed read.
		/// </summary>
		public const string ReadErrorProductNo = "ErrA7ProductNo";

		/// <summary>
		/// Compiled predicate built once by CreateReloadParameterFilter. It is true for an enabled
		/// parameter with ParentId below zero whose Id matches any entry of reloadParameterList.
		/// </summary>
		private Func<Parameter, bool> reloadParameterFilter;

		/// <summary>
		/// Counts the delayed re-authentication rounds that SecurityExtendedErrorHandling makes for
		/// InvalidAuthStatus during a challenge. It runs 0, 1, 2, then goes back to 0 on success or
		/// after the final failure.
		/// </summary>
		private int challengeReqRetryCount;

		/// <summary>
		/// Sizes used for the alarm list and the simultaneous-alarm list in AlarmAndWarningsInfo
		/// and in most status commands. HasAlarm and GetAlarms size their commands from the current
		/// AlarmAndWarnings arrays instead.
		/// </summary>
		private readonly int alarmListLength = 31;

		private readonly int simultaneousAlarmListLength = 8;

		/// <summary>
		/// (group, number) pairs turned into parameter ids by Parameter.GetId in
		/// CreateReloadParameterFilter; the 45 pairs here become 45 OR-ed terms, for example (1, 5)
		/// becomes Parameter.GetId(1, 5).
		/// </summary>
		private readonly List<ValueTuple<int, int>> reloadParameterList = new List<ValueTuple<int, int>>
		{
			new ValueTuple<int, int>(0, 4),

			new ValueTuple<int, int>(1, 0),
			new ValueTuple<int, int>(1, 1),
			new ValueTuple<int, int>(1, 2),
			new ValueTuple<int, int>(1, 3),
			new ValueTuple<int, int>(1, 4),
			new ValueTuple<int, int>(1, 5),
			new ValueTuple<int, int>(1, 6),
			new ValueTuple<int, int>(1, 7),
			new ValueTuple<int, int>(1, 8),
			new ValueTuple<int, int>(1, 9),
			new ValueTuple<int, int>(1, 10),
			new ValueTuple<int, int>(1, 11),
			new ValueTuple<int, int>(1, 12),
			new ValueTuple<int, int>(1, 13),
			new ValueTuple<int, int>(1, 14),
			new ValueTuple<int, int>(1, 15),
			new ValueTuple<int, int>(1, 16),
			new ValueTuple<int, int>(1, 17),
			new ValueTuple<int, int>(1, 18),
			new ValueTuple<int, int>(1, 19),
			new ValueTuple<int, int>(1, 20),
			new ValueTuple<int, int>(1, 21),
			new ValueTuple<int, int>(1, 22),
			new ValueTuple<int, int>(1, 23),
			new ValueTuple<int, int>(1, 24),
			new ValueTuple<int, int>(1, 25),
			new ValueTuple<int, int>(1, 26),
			new ValueTuple<int, int>(1, 27),

			new ValueTuple<int, int>(2, 22),
			
			new ValueTuple<int, int>(6, 5),
			new ValueTuple<int, int>(6, 6),
			new ValueTuple<int, int>(6, 7),
			new ValueTuple<int, int>(6, 8),
			new ValueTuple<int, int>(6, 9),
			new ValueTuple<int, int>(6, 10),
			new ValueTuple<int, int>(6, 23),
			new ValueTuple<int, int>(6, 24),
			new ValueTuple<int, int>(6, 48),
			new ValueTuple<int, int>(6, 49),
			new ValueTuple<int, int>(6, 50),
			new ValueTuple<int, int>(6, 73),
			new ValueTuple<int, int>(6, 74),
			new ValueTuple<int, int>(6, 75),
			new ValueTuple<int, int>(6, 76),
		};

		public override ImageSource Icon
		{
			get
			{
				// A new BitmapImage is created on every read of the property.
				return new BitmapImage(new Uri("../../Images/A7amp56.png", UriKind.Relative));
			}
		}

		/// <summary>
		/// DefaultValueAttribute only informs designers and serializers; the property still starts
		/// at 0 because that is the ulong default. TimeStamp holds the last amp time set by SetTime
		/// or SetTimestamp and is zeroed when the amp drops offline.
		/// </summary>
		[DefaultValue(0)]
		public ulong TimeStamp { get; set; }

		/// <summary>
		/// Set by UpdateAmpStatus to whether pushing the PC clock to the amp succeeded; it is false
		/// whenever the amp already reported a non-zero timestamp.
		/// </summary>
		[DefaultValue(false)]
		public bool IsPCClock { get; set; }

		[DefaultValue(false)]
		public bool IsMasterClock { get; private set; }

		[DefaultValue(false)]
		public bool IsEnableEtherCATClock { get; private set; }

		[DefaultValue(false)]
		public bool IsEnableRTEXClock { get; private set; }

		/// <summary>
		/// Because this returns 1, the maxMotorCount &gt; 1 branches in the Update methods are not
		/// taken for this class; only a single axis with AxisNo 0 is created.
		/// </summary>
		public override int MaxMotorCount
		{
			get
			{
				return 1;
			}
		}

		/// <summary>
		/// When true, UpdateAmpStatus and GetAlarms also refill the history slots of AlarmList
		/// through GetAlarmHistory.
		/// </summary>
		public bool ShouldGetAlarmHistory { get; set; }

		/// <summary>
		/// The serial number and product number must both be read; a failed nickname read is only
		/// logged. The product number then selects the parameter database, and the method fails if
		/// no axis ends up in Childs.
		/// </summary>
		public override bool UpdateForOnline()
		{
			ComSerialNo comSerialNo = new ComSerialNo();
			if (!(base.Comm != null && base.Comm.SendCommand(comSerialNo)))
			{
				P7Log.Print(P7LogTypes.Abnormal, "シリアル番号取得エラー", 1);
				return false;
			}
			this.SerialNo = comSerialNo.SerialNo;
			ComProductNo comProductNo = new ComProductNo();
			if (!(base.Comm != null && base.Comm.SendCommand(comProductNo)))
			{
				P7Log.Print(P7LogTypes.Abnormal, "プロダクト番号取得エラー", 1);
				// SerialNo has already been replaced at this point, while ProductNo gets the error
				// marker instead of keeping a stale value.
				this.ProductNo = ReadErrorProductNo;
				return false;
			}
			this.ProductNo = comProductNo.ProductNo;
			if (!this.GetAmpNickName())
			{
				P7Log.Print(P7LogTypes.Abnormal, "ニックネーム取得エラー", 1);
			}
			// A null database leaves the previous Parameters list in place; otherwise only entries
			// with IsEnable set are kept.
			List<Parameter> parameterDB = WelvarexManager.Instance.GetParameterDB(this.ProductNo);
			if (parameterDB != null)
			{
				this.Parameters = (from p in parameterDB
				where p.IsEnable
				select p).ToList<Parameter>();
			}
			this.VersionInfo.Update();
			base.IsOfflineMode = false;
			int maxMotorCount = this.MaxMotorCount;
			// Childs[0] is read further down, so setup fails when no axis is initialised here.
			if (maxMotorCount == 1 && base.Childs.Count == 0)
			{
				A7Motor a7Motor = new A7Motor(base.Comm, this.Parameters);
				if (!a7Motor.UpdateForOnline())
				{
					P7Log.Print(P7LogTypes.Abnormal, "単軸の初期化エラー", 1);
				}
				else
				{
					a7Motor.AxisNo = 0;
					base.Childs.Add(a7Motor);
				}
			}
			else if (maxMotorCount > 1 && base.Childs.Count < maxMotorCount)
			{
				// Axis numbers count the missing motors from 1 and do not reflect existing slots:
				// with 3 allowed and 1 present, i runs 1 and 2, giving AxisNo 1 and 2.
				int missingMotorCount = maxMotorCount - base.Childs.Count;
				for (int i = 1; i <= missingMotorCount; i++)
				{
					A7Motor axisMotor = new A7Motor(base.Comm, this.Parameters);
					if (!axisMotor.UpdateForOnline())
					{
						P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", i), 1);
					}
					else
					{
						axisMotor.AxisNo = (byte)i;
						base.Childs.Add(axisMotor);
					}
				}
			}
			// Returning here leaves IsOnline untouched, and the pin, wave-graphic, gear and
			// frequency setup below is not run.
			if (base.Childs.Count == 0)
			{
				return false;
			}
			base.IsOnline = true;
			base.InitPinSettingItem(false);
			// The wave-graphic item table follows the first axis's LinearAmpType, which
			// A7Motor.UpdateForOnline has just set.
			base.SetWaveGraphicItemsDB(base.Childs[0].LinearAmpType);
			this.CreateElectronicGearSetting();
			this.CreateFrequencyParameter();
			return true;
		}

		/// <summary>
		/// Same axis setup as UpdateForOnline, but no serial, product or nickname reads are made.
		/// The given productNo is used only for the database lookup and is not stored in ProductNo,
		/// and the electronic gear and frequency parameter are not created.
		/// </summary>
		public override bool SeriesUnkwonAmpsUpdateForOnline(string productNo)
		{
			List<Parameter> parameterDB = WelvarexManager.Instance.GetParameterDB(productNo);
			bool result;
			if (parameterDB == null)
			{
				result = false;
			}
			else
			{
				this.Parameters = (from p in parameterDB
				where p.IsEnable
				select p).ToList<Parameter>();
				this.VersionInfo.Update();
				base.IsOfflineMode = false;
				int maxMotorCount = this.MaxMotorCount;
				if (maxMotorCount == 1 && base.Childs.Count == 0)
				{
					A7Motor a7Motor = new A7Motor(base.Comm, this.Parameters);
					if (!a7Motor.UpdateForOnline())
					{
						P7Log.Print(P7LogTypes.Abnormal, "単軸の初期化エラー", 1);
					}
					else
					{
						a7Motor.AxisNo = 0;
						base.Childs.Add(a7Motor);
					}
				}
				else if (maxMotorCount > 1 && base.Childs.Count < maxMotorCount)
				{
					int missingMotorCount = maxMotorCount - base.Childs.Count;
					for (int i = 1; i <= missingMotorCount; i++)
					{
						A7Motor axisMotor = new A7Motor(base.Comm, this.Parameters);
						if (!axisMotor.UpdateForOnline())
						{
							P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", i), 1);
						}
						else
						{
							axisMotor.AxisNo = (byte)i;
							base.Childs.Add(axisMotor);
						}
					}
				}
				if (base.Childs.Count == 0)
				{
					return false;
				}
				base.IsOnline = true;
				base.InitPinSettingItem(false);
				base.SetWaveGraphicItemsDB(base.Childs[0].LinearAmpType);
				result = true;
			}
			return result;
		}

		/// <summary>
		/// Rebuilds an amp from saved identifiers without a link. The product number and motorType
		/// choose the wave-graphic table, parameters come from the database, and the motors are
		/// created with a null Comm.
		/// </summary>
		public override bool UpdateForOffline(string ampProductNo, string ampSerialNo, string ampNickName, bool isLoadParameter = true, ServoAmpVersionInfo ampVersionInfo = null, string motorType = "")
		{
			this.ProductNo = ampProductNo;
			// Non-linear products and linear products with an empty motorType both use the Basic
			// table; only a linear product with a motorType string goes on to parsing.
			if (!SeriesInfo.Instance.IsLinearAmp(this.ProductNo))
			{
				base.SetWaveGraphicItemsDB(Motor.MotorType.Basic);
			}
			else if (motorType == string.Empty)
			{
				base.SetWaveGraphicItemsDB(Motor.MotorType.Basic);
			}
			else
			{
				// A non-numeric motorType makes int.Parse throw rather than return false; "0"
				// selects Liner directly.
				if (int.Parse(motorType) == 0)
				{
					base.SetWaveGraphicItemsDB(Motor.MotorType.Liner);
				}
				else
				{
					Motor.MotorType parsedMotorType;
					// Enum.TryParse accepts any numeric string, even one with no named member, so
					// IsDefined is what rejects values such as "99"; a defined value such as "2"
					// selects the table for that member.
					if (!Enum.TryParse<Motor.MotorType>(motorType, out parsedMotorType))
					{
						return false;
					}
					if (Enum.IsDefined(typeof(Motor.MotorType), parsedMotorType))
					{
						base.SetWaveGraphicItemsDB(parsedMotorType);
					}
					else
					{
						return false;
					}
				}
			}
			// With isLoadParameter set, Parameters is replaced by the enabled database entries,
			// and a null or empty result fails the call.
			if (isLoadParameter)
			{
				List<Parameter> parameterDB = WelvarexManager.Instance.GetParameterDB(this.ProductNo);
				this.Parameters = ((parameterDB == null) ? null : (from p in parameterDB
				where p.IsEnable
				select p).ToList<Parameter>());
				List<Parameter> parameters = this.Parameters;
				if (parameters == null || parameters.Count == 0)
				{
					return false;
				}
			}
			else
			{
				// Without loading, the existing Parameters list (which must not be null) is kept.
				// Child entries from the database (ParentId > 0) are appended when their Id is
				// absent: existing ids {A}, children {A, B} adds only B.
				List<Parameter> parameterDB = WelvarexManager.Instance.GetParameterDB(this.ProductNo);
				List<Parameter> childParameters;
				if (parameterDB == null)
				{
					return false;
				}
				else
				{
					childParameters = (from p in parameterDB
					where p.ParentId > 0
					select p).ToList<Parameter>();
				}
				using (List<Parameter>.Enumerator enumerator = childParameters.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						Parameter childParameter = enumerator.Current;
						if (!this.Parameters.Any((Parameter x) => x.Id == childParameter.Id))
						{
							this.Parameters.Add(childParameter);
						}
					}
				}
			}
			// Saved version data is applied only when VersionInfo is an A7FirmwareVersionInfo;
			// otherwise it is ignored.
			if (ampVersionInfo != null)
			{
				A7FirmwareVersionInfo a7FirmwareVersionInfo = this.VersionInfo as A7FirmwareVersionInfo;
				if (a7FirmwareVersionInfo != null)
				{
					a7FirmwareVersionInfo.ReadServoAmpVersionInfo(ampVersionInfo);
				}
			}
			this.SerialNo = ampSerialNo;
			this.NickName = ampNickName;
			base.IsOnline = false;
			int maxMotorCount = this.MaxMotorCount;
			if (maxMotorCount == 1 && base.Childs.Count == 0)
			{
				// The motor gets a null link and empty identifiers; if its offline setup fails, it
				// is logged and not added, and the method still returns true.
				A7Motor a7Motor = new A7Motor(null, this.Parameters);
				if (!a7Motor.UpdateForOffline(string.Empty, string.Empty, string.Empty, null, "", false))
				{
					P7Log.Print(P7LogTypes.Abnormal, "単軸の初期化エラー", 1);
				}
				else
				{
					a7Motor.AxisNo = 0;
					base.Childs.Add(a7Motor);
				}
			}
			else if (maxMotorCount > 1 && base.Childs.Count < maxMotorCount)
			{
				int missingMotorCount = maxMotorCount - base.Childs.Count;
				for (int i = 1; i <= missingMotorCount; i++)
				{
					A7Motor axisMotor = new A7Motor(null, this.Parameters);
					if (!axisMotor.UpdateForOffline(string.Empty, string.Empty, string.Empty, null, "", false))
					{
						P7Log.Print(P7LogTypes.Abnormal, string.Format("モータ{0}の初期化エラー", i), 1);
					}
					else
					{
						axisMotor.AxisNo = (byte)i;
						base.Childs.Add(axisMotor);
					}
				}
			}
			// IsOfflineMode is set only after the axes exist, and the default-parameter load runs
			// before the gear and frequency objects are built from those parameters.
			base.IsOfflineMode = true;
			base.InitPinSettingItem(false);
			this.LoadDataBeseDefaultParameters();
			this.CreateElectronicGearSetting();
			this.CreateFrequencyParameter();
			return true;
		}

		/// <summary>
		/// Tries to reattach to a live module by serial and product number, falling back to a mock
		/// module. If neither is found, it checks the existing link by re-reading the serial number
		/// and disconnects on any mismatch.
		/// </summary>
		public override void UpdateOnlineState()
		{
			ServoAmp servoAmp = WelvarexManager.Instance.ConnectModule(this.SerialNo, this.ProductNo, false) ?? WelvarexManager.Instance.ConnectMockModule(this.SerialNo, this.ProductNo);
			if (servoAmp != null)
			{
				A7SerialCom comm;
				// ExecAuthenticateAmp first sends an unauthenticate request when EncryptLib is
				// set. Copying the old object onto the new link therefore makes re-authentication
				// close the earlier session over the new link.
				if ((comm = (base.Comm as A7SerialCom)) != null)
				{
					A7SerialCom newComm;
					if ((newComm = (servoAmp.Comm as A7SerialCom)) != null && comm.EncryptLib != null)
					{
						newComm.EncryptLib = comm.EncryptLib;
					}
				}
				base.Comm = servoAmp.Comm;
				// A failed authentication returns with IsOnline and the motors unchanged, although
				// Comm has already been switched to the new link.
				if (!this.AuthenticateAmp())
				{
					return;
				}
				this.UpdateUsbMode();
				// When the module does not report the execution right as in use, the amp goes
				// online and re-subscribes to connection errors. Each motor gets the new link and
				// up to RetryMax UpdateForOnline attempts; a motor that still fails is left as it
				// is.
				if (!servoAmp.IsUsingGetExecutionRight())
				{
					this.IsViewedEnableGetExecutionRightMsg = false;
					base.Comm.ConnectionChanged += new Action<object, int>(this.OnConnectionChaned);
					base.IsOnline = true;
					foreach (Motor motor in base.Childs)
					{
						motor.Comm = base.Comm;
						int retryCount = 0;
						while (retryCount < ServoAmp.RetryMax && !motor.UpdateForOnline())
						{
							retryCount++;
						}
					}
					return;
				}
				// The flag limits the dialog to one showing until a successful reconnect clears
				// it. Dispatcher.Invoke runs the dialog on the UI thread and blocks this caller
				// until it returns.
				if (!this.IsViewedEnableGetExecutionRightMsg)
				{
					Application.Current.Dispatcher.Invoke(delegate()
					{
						string messageBoxText = string.Format(Resources.MsgErrorCannotConnectForGetExecutionRight, servoAmp.DisplayPIN);
						string title = Resources.TitleError;
						MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, messageBoxText, Application.Current.MainWindow, MessageDialog.DefaultButton.OK, title, MessageDialog.MessageBoxIcon.Hand);
					});
					this.IsViewedEnableGetExecutionRightMsg = true;
				}
				base.IsOnline = false;
				base.Comm.DisConnect();
				return;
			}
			// With no module found and no link, the amp is marked offline and the local timestamp
			// is cleared.
			if (base.Comm == null)
			{
				base.IsOnline = false;
				this.TimeStamp = 0UL;
				return;
			}
			// Only an amp already online is re-checked; an offline amp, a failed serial read or a
			// different serial number all fall through to disconnect.
			if (base.IsOnline)
			{
				ComSerialNo comSerialNo = new ComSerialNo();
				if (base.Comm != null && base.Comm.SendCommand(comSerialNo) && this.SerialNo == comSerialNo.SerialNo)
				{
					base.IsOnline = true;
					this.UpdateForAllMotor();
					return;
				}
			}
			base.Comm.DisConnect();
			base.IsOnline = false;
		}

		/// <summary>
		/// True only when the status read succeeds and the reply reports IsServoON; a null link or
		/// a failed send gives false.
		/// </summary>
		public override bool GetExternalServoOnState()
		{
			ComGetCurrentStatus comGetCurrentStatus = new ComGetCurrentStatus(this.alarmListLength, this.simultaneousAlarmListLength);
			return base.Comm != null && base.Comm.SendCommand(comGetCurrentStatus) && comGetCurrentStatus.IsServoON;
		}

		/// <summary>
		/// Refreshes the nickname and the current status. Status fields are copied under the
		/// manager-wide alarm lock, and the amp clock is synced from the PC when it reports no
		/// timestamp. A failed status read marks the amp offline.
		/// </summary>
		public override void UpdateAmpStatus()
		{
			this.GetAmpNickName();
			ComGetCurrentStatus comGetCurrentStatus = new ComGetCurrentStatus(this.alarmListLength, this.simultaneousAlarmListLength);
			if (base.Comm != null && base.Comm.SendCommand(comGetCurrentStatus))
			{
				object lockAlarmAndWarnings = WelvarexManager.Instance.LockAlarmAndWarnings;
				lock (lockAlarmAndWarnings)
				{
					// Only slot 0 of AlarmList is replaced; slots from 1 upward keep the history
					// written by GetAlarmHistory.
					this.AlarmAndWarnings.AlarmList[0] = comGetCurrentStatus.AlarmAndWarnings.AlarmList[0];
					this.AlarmAndWarnings.SimultaneousAlarmList = comGetCurrentStatus.AlarmAndWarnings.SimultaneousAlarmList;
					this.AlarmAndWarnings.CurrentWarning = comGetCurrentStatus.AlarmAndWarnings.CurrentWarning;
					this.AlarmAndWarnings.WarningFlg = comGetCurrentStatus.AlarmAndWarnings.WarningFlg;
					this.AlarmAndWarnings.WarningFlg2 = comGetCurrentStatus.AlarmAndWarnings.WarningFlg2;
					this.SetAlarmCount();
					this.SetWarningCount();
					if (this.ShouldGetAlarmHistory)
					{
						this.GetAlarmHistories();
					}
				}
				this.IsExternalServoOn = comGetCurrentStatus.IsServoON;
				this.IsUsbBP = comGetCurrentStatus.IsUsbBP;
				// An OK reply with timestamp 0 triggers SetTimestamp with the PC time, and
				// IsPCClock records whether that succeeded. Any other case clears IsPCClock and
				// the local TimeStamp.
				if (comGetCurrentStatus.Result == CommandResultTypes.OK && comGetCurrentStatus.TimeStamp == 0UL)
				{
					this.IsPCClock = this.SetTimestamp(DateTime.Now);
					return;
				}
				this.IsPCClock = false;
				this.TimeStamp = 0UL;
				return;
			}
			else
			{
				P7Log.Print(P7LogTypes.Abnormal, string.Format("ComGetCurrentStatusコマンド失敗 {0}", comGetCurrentStatus.Result), 1);
				base.IsOnline = false;
			}
		}

		/// <summary>
		/// Reads IsUsbBP from a status reply; a null link or a failed send leaves the previous
		/// value.
		/// </summary>
		public void UpdateUsbMode()
		{
			if (base.Comm == null)
			{
				return;
			}
			ComGetCurrentStatus comGetCurrentStatus = new ComGetCurrentStatus(this.alarmListLength, this.simultaneousAlarmListLength);
			if (!base.Comm.SendCommand(comGetCurrentStatus))
			{
				return;
			}
			this.IsUsbBP = comGetCurrentStatus.IsUsbBP;
		}

		/// <summary>
		/// An optional pinList overrides the command's pin numbers and must be at least as long as
		/// PinNoList. With 4 pins expected, a 6-entry list copies its first 4, while a 3-entry list
		/// returns null without sending.
		/// </summary>
		public override AmpState GetReadArrays(byte axisNo, byte[] pinList = null)
		{
			ComBulkReadArray comBulkReadArray = new ComBulkReadArray(axisNo);
			if (pinList != null)
			{
				if (pinList.Length < comBulkReadArray.PinNoList.Length)
				{
					return null;
				}
				for (int i = 0; i < comBulkReadArray.PinNoList.Length; i++)
				{
					comBulkReadArray.PinNoList[i] = pinList[i];
				}
			}
			if (base.Comm != null && base.Comm.SendCommand(comBulkReadArray))
			{
				return comBulkReadArray.State;
			}
			P7Log.Print(P7LogTypes.Abnormal, "内部変数一括読み込みエラー", 1);
			return null;
		}

		/// <summary>
		/// The alarm numbers are taken from the reply to the status command.
		/// </summary>
		public override bool HasAlarm()
		{
			ComGetCurrentStatus cmd = new ComGetCurrentStatus(this.AlarmAndWarnings.AlarmList.Length, this.AlarmAndWarnings.SimultaneousAlarmList.Length);
			if (base.Comm != null && base.Comm.SendCommand(cmd))
			{
				// A main alarm number above 0 counts as an alarm; AlarmNoMain and AlarmNoSub are
				// stored even when they are 0.
				bool result = cmd.AlarmAndWarnings.AlarmList[0].AlarmNoMain > 0;
				this.AlarmNoMain = cmd.AlarmAndWarnings.AlarmList[0].AlarmNoMain;
				this.AlarmNoSub = cmd.AlarmAndWarnings.AlarmList[0].AlarmNoSub;
				return result;
			}
			return false;
		}

		/// <summary>
		/// Sends a time offset built from dateTime and stores the timestamp echoed in the reply,
		/// whereas SetTimestamp stores the value it sent.
		/// </summary>
		public bool SetTime(DateTime dateTime)
		{
			ComSetTimeOffset comSetTimeOffset = new ComSetTimeOffset(dateTime.ConvertDateTimeToTimeStampA7Format());
			if (base.Comm != null && base.Comm.SendCommand(comSetTimeOffset))
			{
				this.TimeStamp = comSetTimeOffset.RecieveTimeStamp;
				return true;
			}
			return false;
		}

		/// <summary>
		/// The whole status object is swapped in first, and the history is then read into it.
		/// </summary>
		public override bool GetAlarms()
		{
			if (base.Comm == null)
			{
				return false;
			}
			AlarmAndWarningsInfo alarmAndWarnings = this.AlarmAndWarnings;
			// If AlarmAndWarnings is null, both list sizes fall back to 0 for the request.
			int alarmCount = (alarmAndWarnings != null) ? alarmAndWarnings.AlarmList.Length : 0;
			AlarmAndWarningsInfo alarmAndWarnings2 = this.AlarmAndWarnings;
			ComGetCurrentStatus comGetCurrentStatus = new ComGetCurrentStatus(alarmCount, (alarmAndWarnings2 != null) ? alarmAndWarnings2.SimultaneousAlarmList.Length : 0);
			if (!(base.Comm != null && base.Comm.SendCommand(comGetCurrentStatus)))
			{
				P7Log.Print(P7LogTypes.Abnormal, "エラー", 1);
				return false;
			}
			// The whole object is replaced, so any code still holding the previous
			// AlarmAndWarnings reference keeps the old values.
			this.AlarmAndWarnings = comGetCurrentStatus.AlarmAndWarnings;
			if (this.ShouldGetAlarmHistory)
			{
				this.GetAlarmHistories();
			}
			return true;
		}

		/// <summary>
		/// Sends one reboot command three times with CmdCounter 0, 1 and 2, 100 ms apart. The first
		/// two sends must succeed with ErrorResultCode 0. A failed third send still returns true on
		/// Timeout unless rebootMode is None.
		/// </summary>
		public override bool Reboot(Motor motor, out RebootErrorType rebootErrorType, RebootMode rebootMode = RebootMode.Config)
		{
			rebootErrorType = RebootErrorType.Success;
			if (!base.IsOnline)
			{
				rebootErrorType = RebootErrorType.OfflineError;
				return false;
			}
			try
			{
				ComReboot comReboot = new ComReboot(0, rebootMode);
				comReboot.CmdCounter = 0;
				if (base.Comm == null || !base.Comm.SendCommand(comReboot) || comReboot.ErrorResultCode != 0)
				{
					P7Log.Print(P7LogTypes.Abnormal, "Reboolエラー(ユーザー) 0", 1);
					rebootErrorType = this.GetRebootErrorType(comReboot.ErrorResultCode, comReboot.Result);
					return false;
				}
				// Each pause runs on the calling thread, so the whole sequence blocks the caller
				// for at least 200 ms.
				Thread.Sleep(100);
				comReboot.CmdCounter = 1;
				if (base.Comm == null || !base.Comm.SendCommand(comReboot) || comReboot.ErrorResultCode != 0)
				{
					P7Log.Print(P7LogTypes.Abnormal, "Reboolエラー(ユーザー) 1", 1);
					rebootErrorType = this.GetRebootErrorType(comReboot.ErrorResultCode, comReboot.Result);
					return false;
				}
				Thread.Sleep(100);
				comReboot.CmdCounter = 2;
				// A null Comm or a successful third send skips this block. With mode None the
				// method then returns true; otherwise it returns false with PowerOFFError or
				// PowerONError, chosen by IsExternalServoOn. A caught exception ends the same way.
				if (base.Comm != null && !base.Comm.SendCommand(comReboot))
				{
					rebootErrorType = this.GetRebootErrorType(comReboot.ErrorResultCode, comReboot.Result);
					if (rebootMode == RebootMode.None)
					{
						return false;
					}
					if (comReboot.Result == CommandResultTypes.Timeout)
					{
						return true;
					}
					P7Log.Print(P7LogTypes.Abnormal, "Reboolエラー(ユーザー) 2", 1);
					return false;
				}
			}
			catch (Exception ex)
			{
				P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
			}
			if (rebootMode == RebootMode.None)
			{
				return true;
			}
			rebootErrorType = (this.IsExternalServoOn ? RebootErrorType.PowerOFFError : RebootErrorType.PowerONError);
			return false;
		}

		public override void GetAlarmHistories()
		{
			this.GetAlarmHistory();
		}

		/// <summary>
		/// Requires the first axis to be online and the base HasAlarm(ref) call to succeed, so
		/// Childs must not be empty. Specific alarm numbers and bits in the stored AlarmAndWarnings
		/// data then block the refresh.
		/// </summary>
		public override bool CanBootBatteryRefresh()
		{
			bool canBoot = true;
			canBoot &= this.Childs[0].IsOnline;
			bool hasAlarm = false;
			if (this.HasAlarm(ref hasAlarm))
			{
				// The check reads cached AlarmAndWarnings data, not a fresh reply, and indexes
				// SimultaneousAlarmList up to position 4, so that list needs at least 5 entries.
				if (this.AlarmAndWarnings.AlarmList[0].AlarmNoMain == 21 && this.AlarmAndWarnings.AlarmList[0].AlarmNoSub == 0)
				{
					canBoot = false;
				}
				else if ((this.AlarmAndWarnings.SimultaneousAlarmList[4].SoftErr & 64) > 0 || (this.AlarmAndWarnings.SimultaneousAlarmList[4].SoftErr & 32) > 0 || (this.AlarmAndWarnings.SimultaneousAlarmList[0].HardErr & 8) > 0)
				{
					canBoot = false;
				}
			}
			else
			{
				canBoot = false;
			}
			return canBoot;
		}

		public override bool IsForceOutput()
		{
			ComGetCurrentStatus comGetCurrentStatus = new ComGetCurrentStatus(this.alarmListLength, this.simultaneousAlarmListLength);
			return base.Comm != null && base.Comm.SendCommand(comGetCurrentStatus) && comGetCurrentStatus.IsAbsOutputMode;
		}

		/// <summary>
		/// The state is reset to Unknown first, so an offline amp or a failed read leaves Unknown.
		/// A raw value of 1 maps to Init and any other value to OtherThanInit.
		/// </summary>
		public override void GetEtherCatState()
		{
			this.EtherCatState = EtherCatState.Unknown;
			if (!base.IsOnline)
			{
				return;
			}
			byte etherCatState;
			if (this.GetEtherCatState(out etherCatState))
			{
				if (etherCatState == 1)
				{
					this.EtherCatState = EtherCatState.Init;
					return;
				}
				this.EtherCatState = EtherCatState.OtherThanInit;
			}
		}

		/// <summary>
		/// The type of link decides: an A7SerialCom runs the challenge handshake, a MockCom passes
		/// at once, and a null or any other link fails.
		/// </summary>
		public bool AuthenticateAmp()
		{
			switch (base.Comm)
			{
			case A7SerialCom a7SerialCom:
				return this.ExecAuthenticateAmp(a7SerialCom);
			case MockCom _:
				return true;
			default:
				return false;
			}
		}

		/// <summary>
		/// Sends the white-noise setup with servo-on or servo-off measurement. IsFFTServoOn changes
		/// to the requested value only on success, except that a failed switch-off still records
		/// false.
		/// </summary>
		public override bool ChangeFFTServoOnOff(bool servoOn)
		{
			// Switching on first needs ChangeEnableFFTServoParameter to succeed; no command is
			// sent if it fails.
			if (servoOn && !base.ChangeEnableFFTServoParameter(this.IsFFTAutoServoOn))
			{
				return false;
			}
			FftMeasureMode measurementMode = servoOn ? FftMeasureMode.ServoOn : FftMeasureMode.ServoOff;
			ComApplyWhiteNoise comApplyWhiteNoise = new ComApplyWhiteNoise(FftApplyMode.SetConditionAndCreate, measurementMode, this.FrequencyParameter);
			if (base.Comm.SendCommand(comApplyWhiteNoise) && comApplyWhiteNoise.ErrorResultCode == 0)
			{
				this.IsFFTServoOn = servoOn;
				if (this.IsFFTServoOn)
				{
					this.StartFFTServoON();
				}
				else
				{
					this.CallStopFFT();
				}
				return true;
			}
			if (!servoOn)
			{
				this.IsFFTServoOn = false;
			}
			return false;
		}

		/// <summary>
		/// The out factor starts as ConnectionFaildError and becomes MeasurementFaildError only
		/// when the reply reports a servo-off error. ApplySignal differs only in sending StartTest
		/// instead of SetConditionAndCreate.
		/// </summary>
		public override bool FftCreateSignal(out FftErrorFactor fftErrorFactor)
		{
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			if (base.Comm == null)
			{
				return false;
			}
			ComApplyWhiteNoise comApplyWhiteNoise = new ComApplyWhiteNoise(FftApplyMode.SetConditionAndCreate, (FftMeasureMode)this.FrequencyParameter.MeasurementMode, this.FrequencyParameter);
			if (base.Comm.SendCommand(comApplyWhiteNoise))
			{
				fftErrorFactor = FftErrorFactor.Normal;
				return true;
			}
			if (comApplyWhiteNoise.ResultIsServoOffError)
			{
				fftErrorFactor = FftErrorFactor.MeasurementFaildError;
			}
			return false;
		}

		public override bool ApplySignal(out FftErrorFactor fftErrorFactor)
		{
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			if (base.Comm == null)
			{
				return false;
			}
			ComApplyWhiteNoise comApplyWhiteNoise = new ComApplyWhiteNoise(FftApplyMode.StartTest, (FftMeasureMode)this.FrequencyParameter.MeasurementMode, this.FrequencyParameter);
			if (base.Comm.SendCommand(comApplyWhiteNoise))
			{
				fftErrorFactor = FftErrorFactor.Normal;
				return true;
			}
			if (comApplyWhiteNoise.ResultIsServoOffError)
			{
				fftErrorFactor = FftErrorFactor.MeasurementFaildError;
			}
			return false;
		}

		/// <summary>
		/// Polls progress with ConfirmProgress, and on success returns the amp's status and rate
		/// through the out parameters.
		/// </summary>
		public override bool GetFftProgressState(out FFTStatus status, out byte rate, out FftErrorFactor fftErrorFactor)
		{
			status = FFTStatus.Init;
			rate = 0;
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			if (base.Comm == null)
			{
				return false;
			}
			ComApplyWhiteNoise comApplyWhiteNoise = new ComApplyWhiteNoise(FftApplyMode.ConfirmProgress, (FftMeasureMode)this.FrequencyParameter.MeasurementMode, this.FrequencyParameter);
			if (base.Comm.SendCommand(comApplyWhiteNoise))
			{
				status = comApplyWhiteNoise.Status;
				rate = comApplyWhiteNoise.ProgressRate;
				fftErrorFactor = FftErrorFactor.Normal;
				// Waiting, Finish and ServoOffWaiting set on the base are not overwritten by a
				// poll; in those states only the out values carry the amp's report.
				if (base.FFTStatus != FFTStatus.Waiting && base.FFTStatus != FFTStatus.Finish && base.FFTStatus != FFTStatus.ServoOffWaiting)
				{
					base.FFTStatus = status;
					base.FFTProgress = rate;
				}
				return true;
			}
			if (comApplyWhiteNoise.ResultIsServoOffError)
			{
				fftErrorFactor = FftErrorFactor.MeasurementFaildError;
			}
			return false;
		}

		/// <summary>
		/// Reads Input, Output1, Gain1 and Phase1 in that order through ReadFftData. It then pairs
		/// Gain1 and Phase1 with frequencies from the database for this product and sampling rate.
		/// The out factor left is the one from the last read.
		/// </summary>
		public override bool GetTotalFftData(FrequencyData frequencyData, out FftErrorFactor fftErrorFactor)
		{
			FftDataType[] dataTypes = new FftDataType[]
			{
				FftDataType.Input,
				FftDataType.Output1,
				FftDataType.Gain1,
				FftDataType.Phase1
			};
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			byte typeIndex = 0;
			while ((int)typeIndex < dataTypes.Count<FftDataType>())
			{
				List<int> resultData;
				List<double> resultDoubleData;
				List<short> resultShortData;
				// A failed read returns at once, and lists assigned by earlier iterations stay set
				// on frequencyData.
				if (!this.ReadFftData(dataTypes[(int)typeIndex], out resultData, out resultDoubleData, out resultShortData, out fftErrorFactor))
				{
					return false;
				}
				switch (dataTypes[(int)typeIndex])
				{
				case FftDataType.Input:
					frequencyData.InputDataList = resultData;
					break;
				case FftDataType.Output1:
					frequencyData.OutputData1List = resultData;
					break;
				case FftDataType.Gain1:
					frequencyData.Gain1List = resultDoubleData;
					break;
				case FftDataType.Phase1:
					frequencyData.Phase1List = resultDoubleData;
					break;
				}
				typeIndex += 1;
			}
			try
			{
				frequencyData.FreqList = SampleProject.Model.Managers.PanatermManager.Instance.GetFrequencyDataDB(this.ProductNo, (long)this.FrequencyParameter.SamplingRate).ToList<double>();
				// A frequency table whose length differs from Gain1 gives false without building
				// Datas.
				if (frequencyData.Gain1List.Count != frequencyData.FreqList.Count || frequencyData.Gain1List.Count != frequencyData.FreqList.Count)
				{
					return false;
				}
				for (int i = 0; i < frequencyData.FreqList.Count; i++)
				{
					// Frequencies below 0.1 are dropped, so Datas can hold fewer points than
					// FreqList: with FreqList [0, 0.05, 1.2], only the 1.2 point is added.
					if (!(frequencyData.FreqList[i] < 0.1))
					{
						frequencyData.Datas.Add(new FrequencyData.MeasurementData(frequencyData.FreqList[i], frequencyData.Gain1List[i], frequencyData.Phase1List[i]));
					}
				}
			}
			catch (Exception)
			{
				P7Log.Print(P7LogTypes.Exception, string.Format("CSVから周波数データの取得に失敗  サンプリングレート:{0}", this.FrequencyParameter.SamplingRate), 1);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Reads frequency, gain, phase and DataNo from the amp itself instead of the database.
		/// DataNo must come last because it builds resonance pairs by indexing the three lists
		/// filled before it.
		/// </summary>
		public override bool A7TuningGetTotalFftData(FrequencyData frequencyData, out FftErrorFactor fftErrorFactor)
		{
			FftDataType[] dataTypes = new FftDataType[]
			{
				FftDataType.TuningFrequency,
				FftDataType.TuningGain,
				FftDataType.TuningPhase,
				FftDataType.DataNo
			};
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			byte typeIndex = 0;
			while ((int)typeIndex < dataTypes.Count<FftDataType>())
			{
				List<int> resultData;
				List<double> resultDoubleData;
				List<short> resultShortData;
				if (!this.ReadFftData(dataTypes[(int)typeIndex], out resultData, out resultDoubleData, out resultShortData, out fftErrorFactor))
				{
					return false;
				}
				FftDataType fftDataType = dataTypes[(int)typeIndex];
				if (fftDataType != FftDataType.TuningFrequency)
				{
					if (fftDataType != FftDataType.TuningGain)
					{
						if (fftDataType != FftDataType.TuningPhase)
						{
							// DataNo returns doubles for the stability margin and shorts holding
							// 20 resonance indices followed by 20 antiresonance indices. Zip stops
							// at the shorter run if fewer than 40 shorts arrive.
							if (fftDataType == FftDataType.DataNo)
							{
								frequencyData.StabilityMargin = new FrequencyData.StabilityMarginData(resultDoubleData);
								IEnumerable<short> resonanceIndices = resultShortData.Take(20);
								IEnumerable<short> antiresonanceIndices = resultShortData.Skip(20).Take(20);
								IEnumerable<Tuple<short, short>> indexPairs = resonanceIndices.Zip(antiresonanceIndices, (short r, short a) => Tuple.Create<short, short>(r, a));
								int resonanceNo = 1;
								foreach (Tuple<short, short> tuple in indexPairs)
								{
									// Indices are 1-based and must be within FreqList on both
									// sides, so (5, 9) uses FreqList[4] and FreqList[8] while (0,
									// 3) is skipped. resonanceNo advances only for kept pairs.
									if (tuple.Item1 >= 1 && (int)tuple.Item1 <= frequencyData.FreqList.Count<double>() && tuple.Item2 >= 1 && (int)tuple.Item2 <= frequencyData.FreqList.Count<double>())
									{
										FrequencyData.MeasurementData resonanceMeasurementData = new FrequencyData.MeasurementData(frequencyData.FreqList[tuple.Item1 - 1], frequencyData.Gain1List[tuple.Item1 - 1], frequencyData.Phase1List[tuple.Item1 - 1]);
										FrequencyData.MeasurementData antiresonanceMeasurementData = new FrequencyData.MeasurementData(frequencyData.FreqList[tuple.Item2 - 1], frequencyData.Gain1List[tuple.Item2 - 1], frequencyData.Phase1List[tuple.Item2 - 1]);
										frequencyData.ResonanceDatas.Add(new FrequencyData.ResonanceData(resonanceNo, resonanceMeasurementData, antiresonanceMeasurementData));
										resonanceNo++;
									}
								}
							}
						}
						else
						{
							frequencyData.Phase1List = resultDoubleData;
						}
					}
					else
					{
						frequencyData.Gain1List = resultDoubleData;
					}
				}
				else
				{
					frequencyData.FreqList = resultDoubleData;
				}
				typeIndex += 1;
			}
			try
			{
				if (frequencyData.Gain1List.Count != frequencyData.FreqList.Count || frequencyData.Gain1List.Count != frequencyData.FreqList.Count)
				{
					return false;
				}
				for (int i = 0; i < frequencyData.FreqList.Count; i++)
				{
					if (!(frequencyData.FreqList[i] < 0.1))
					{
						frequencyData.Datas.Add(new FrequencyData.MeasurementData(frequencyData.FreqList[i], frequencyData.Gain1List[i], frequencyData.Phase1List[i]));
					}
				}
			}
			catch (Exception)
			{
				P7Log.Print(P7LogTypes.Exception, string.Format("CSVから周波数データの取得に失敗  サンプリングレート:{0}", this.FrequencyParameter.SamplingRate), 1);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Reads one FFT data type in 64-value blocks. The expected count sets the number of
		/// blocks, and results go into the int, double or short list that matches the type. Torque
		/// saturation is reported but still returns true.
		/// </summary>
		public override bool ReadFftData(FftDataType type, out List<int> resultData, out List<double> resultDoubleData, out List<short> resultShortData, out FftErrorFactor fftErrorFactor)
		{
			resultData = new List<int>();
			resultDoubleData = new List<double>();
			resultShortData = new List<short>();
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			if (base.Comm == null)
			{
				return false;
			}
			int receivedDataCount = 0;
			bool isFamilyC7 = SeriesInfo.Instance.IsFamilyC7(this.ProductNo);
			double expectedDataCount = 0.0;
			switch (type)
			{
			case FftDataType.Input:
			case FftDataType.Output1:
				expectedDataCount = 4096.0;
				break;
			case FftDataType.Gain1:
			case FftDataType.Phase1:
				// Gain and phase use the longer counts only in measurement mode 10, where
				// C7-family products take 2100 values and the others 2356.
				if (this.FrequencyParameter.MeasurementMode == 10)
				{
					expectedDataCount = (isFamilyC7 ? 2100.0 : 2356.0);
				}
				else
				{
					expectedDataCount = 2048.0;
				}
				break;
			case FftDataType.TuningFrequency:
			case FftDataType.TuningGain:
			case FftDataType.TuningPhase:
				expectedDataCount = (isFamilyC7 ? 2100.0 : 2356.0);
				break;
			case FftDataType.DataNo:
				expectedDataCount = 64.0;
				break;
			}
			double dataNumPerBlock = 64.0;
			// Blocks = ceiling(count / 64): 4096 gives 64, 2356 gives 37 (36.8 rounded up), 2100
			// gives 33, 2048 gives 32, and 64 gives 1.
			int blockCount = (int)Math.Ceiling(expectedDataCount / dataNumPerBlock);
			for (byte blockNo = 0; blockNo < (byte)blockCount; blockNo += 1)
			{
				ComReadA7ExtendFFTData comReadA7ExtendFFTData = new ComReadA7ExtendFFTData(type, blockNo);
				// A failed send is tolerated only when it carries the torque-saturation flag; a
				// servo-alarm result fails with MeasurementFaildError whether or not the send
				// succeeded.
				if ((base.Comm == null || !base.Comm.SendCommand(comReadA7ExtendFFTData)) && !comReadA7ExtendFFTData.ResultIsTorqueSaturationError)
				{
					if (comReadA7ExtendFFTData.ResultIsServoAlarmError)
					{
						fftErrorFactor = FftErrorFactor.MeasurementFaildError;
					}
					return false;
				}
				if (comReadA7ExtendFFTData.ResultIsServoAlarmError)
				{
					fftErrorFactor = FftErrorFactor.MeasurementFaildError;
					return false;
				}
				// Once set, TorqueSaturationError stays for the rest of the loop and is returned
				// with true, because the final reset to Normal skips it.
				if (comReadA7ExtendFFTData.ResultIsTorqueSaturationError)
				{
					fftErrorFactor = FftErrorFactor.TorqueSaturationError;
				}
				receivedDataCount += comReadA7ExtendFFTData.DataNum;
				switch (type)
				{
				case FftDataType.Input:
				case FftDataType.Output1:
					resultData.AddRange(comReadA7ExtendFFTData.ResultData.ToList<int>());
					break;
				case FftDataType.Gain1:
				case FftDataType.Phase1:
				case FftDataType.TuningFrequency:
				case FftDataType.TuningGain:
				case FftDataType.TuningPhase:
					resultDoubleData.AddRange(comReadA7ExtendFFTData.ResultDoubleData.ToList<double>());
					break;
				case FftDataType.DataNo:
					resultShortData.AddRange(comReadA7ExtendFFTData.ResultShortData.ToList<short>());
					resultDoubleData.AddRange(comReadA7ExtendFFTData.ResultDoubleData.ToList<double>());
					break;
				}
			}
			// Double lists are cut to the total DataNum reported. If each of 37 blocks appended 64
			// values (2368) against a total of 2356, the last 12 are removed. Int and DataNo lists
			// are not trimmed.
			if ((type == FftDataType.Gain1 || type == FftDataType.Phase1 || type == FftDataType.TuningGain || type == FftDataType.TuningPhase || type == FftDataType.TuningFrequency) && receivedDataCount < resultDoubleData.Count)
			{
				resultDoubleData.RemoveRange(receivedDataCount, resultDoubleData.Count - receivedDataCount);
			}
			if (fftErrorFactor != FftErrorFactor.TorqueSaturationError)
			{
				fftErrorFactor = FftErrorFactor.Normal;
			}
			return true;
		}

		/// <summary>
		/// Only measurement mode 0 is validated; every other mode passes without checks.
		/// </summary>
		public override bool CheckFftStart(out string errorMessage)
		{
			errorMessage = string.Empty;
			if (this.FrequencyParameter.MeasurementMode != 0)
			{
				return true;
			}
			// Amplitude plus the absolute offset must stay below AmplitudeOffsetMax: amplitude 300
			// with offset -250 gives 550, which fails against a maximum of 500.
			int amplitudePlusOffset = this.FrequencyParameter.InputSignal1AmplitudeValue + Math.Abs(this.FrequencyParameter.InputSignal1OffsetValue);
			if (amplitudePlusOffset >= this.FrequencyParameter.AmplitudeOffsetMax)
			{
				errorMessage = string.Format(Resources.MsgErrFftCondition, this.FrequencyParameter.AmplitudeOffsetMax);
				P7Log.Print(P7LogTypes.Abnormal, string.Format("測定モード速度閉ループ特性、測定設定エラー 振幅＋オフセット絶対値{0}以上 v:{1}", this.FrequencyParameter.AmplitudeOffsetMax, amplitudePlusOffset), 1);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Reads one channel's samples block by block into an array sized SamplingDataNum. A
		/// non-zero error code can end the read early with true, so callers must check errorCode as
		/// well as the return value.
		/// </summary>
		public override bool SplitReadingWaveGraphic(byte channel, out ulong timeStamp, out int[] resultData, out byte errorCode)
		{
			errorCode = 0;
			timeStamp = 0UL;
			resultData = new int[base.WaveGraphicParameter.SamplingDataNum];
			if (string.IsNullOrEmpty(this.ProductNo))
			{
				return false;
			}
			// The item is looked up in the Basic table whatever the motor type; its Size decides
			// between 16-bit blocks and wider blocks.
			WaveGraphItem waveGraphItem = (from x in WelvarexManager.Instance.GetWaveGraphItemDB(this.ProductNo, Motor.MotorType.Basic)
			where x.Id == this.WaveGraphicParameter.MeasurementParameter.Channels[(int)channel]
			select x).FirstOrDefault<WaveGraphItem>();
			byte blockCount;
			bool is16bit = true;
			if (waveGraphItem == null)
			{
				blockCount = (byte)(this.WaveGraphicParameter.SamplingDataNum / ComA7WaveGraphicSplitReading.DataBytes);
			}
			else
			{
				is16bit = (waveGraphItem.Size <= 16);
				if (is16bit)
				{
					blockCount = (byte)(this.WaveGraphicParameter.SamplingDataNum / ComA7WaveGraphicSplitReading.DataBytes);
				}
				else
				{
					// Wider items use 64 samples per block, so 2048 samples give 32 blocks;
					// integer division drops any remainder, and unknown items use the 16-bit block
					// size.
					blockCount = (byte)(this.WaveGraphicParameter.SamplingDataNum / 64L);
				}
			}
			for (byte blockNo = 0; blockNo < blockCount; blockNo += 1)
			{
				ComA7WaveGraphicSplitReading cmd = new ComA7WaveGraphicSplitReading(blockNo, channel, is16bit);
				// On a mock link any non-zero error code returns true at once; a failed send
				// returns false.
				MockCom mockCom = base.Comm as MockCom;
				if (mockCom != null)
				{
					bool isSent;
					if (base.Comm != null)
					{
						isSent = base.Comm.SendCommand(cmd);
					}
					else
					{
						isSent = false;
					}
					errorCode = cmd.ErrorResultCode;
					if (!isSent)
					{
						return false;
					}
					if (errorCode != 0)
					{
						return true;
					}
				}
				else
				{
					// On a real link both OK and ErrorResponse are accepted at first. Error bits 1
					// or 4 end the read with true; any other ErrorResponse fails.
					base.Comm?.SendCommandForGetMotorError(cmd);
					errorCode = cmd.ErrorResultCode;
					if (base.Comm == null || (cmd.Result != CommandResultTypes.OK && cmd.Result != CommandResultTypes.ErrorResponse))
					{
						return false;
					}
					bool mustSucceed = true;
					bool isNotReady = false;
					if ((errorCode & 1) != 0 || (errorCode & 4) != 0)
					{
						mustSucceed = false;
						isNotReady = true;
					}
					if (cmd.Result != CommandResultTypes.OK && mustSucceed)
					{
						return false;
					}
					if (isNotReady)
					{
						return true;
					}
				}
				timeStamp = cmd.TimeStampData;
				// Block data is placed by blockNo times the block length: block 2 with 32 values
				// fills indices 64 to 95. timeStamp ends up as the value from the last block read.
				for (int i = 0; i < cmd.ResultData.Length; i++)
				{
					resultData[(int)blockNo * cmd.ResultData.Length + i] = cmd.ResultData[i];
				}
			}
			// After a full read from a mock that uses a moving start trigger, the channel is
			// marked as read on the mock device.
			MockCom mockDeviceCom = base.Comm as MockCom;
			if (mockDeviceCom != null)
			{
				CyleVik.Device mockDevice = MockManager.Instance.GetMockDevice(mockDeviceCom.ProductNo, mockDeviceCom.SerialNo);
				if (mockDevice != null && mockDevice.IsUseMovingStartTrigger)
				{
					mockDevice.SetWaveTriggerReadedFlag(channel);
				}
			}
			return true;
		}

		/// <summary>
		/// Asks the amp for the minimum wave-graphic sampling cycle; offline or on a failed read it
		/// logs and returns 62500.
		/// </summary>
		public override long GetSamplingCycleMin()
		{
			int result;
			if (base.IsOnline)
			{
				ComGeneralPurpose comGeneralPurpose = new ComGeneralPurpose(Expansion1Classification.WAVEGRAPHIC_DATA)
				{
					FuncNo = 1,
					Expansion1 = 8,
					Expansion2 = 0,
					Expansion3 = 0,
					Expansion4 = 0
				};
				if (base.Comm != null && base.Comm.SendCommand(comGeneralPurpose))
				{
					result = comGeneralPurpose.ResultValue;
				}
				else
				{
					P7Log.Print(P7LogTypes.Abnormal, "波形グラフィック最小サンプリング周期読み出しエラー 暫定で" + 62500.ToString() + "nsecをセット", 1);
					result = 62500;
				}
			}
			else
			{
				P7Log.Print(P7LogTypes.Abnormal, "波形グラフィック最小サンプリング周期読み出しエラー 暫定で" + 62500.ToString() + "nsecをセット", 1);
				result = 62500;
			}
			return (long)result;
		}

		/// <summary>
		/// The request goes over base.Comm, but EncryptLib is cleared on the given link whether the
		/// send succeeded or Comm was null.
		/// </summary>
		public void ExecuteUnauthReq(A7SerialCom comm)
		{
			ComUnauthReq cmd = new ComUnauthReq();
			if (base.Comm != null)
			{
				base.Comm.SendCommand(cmd);
			}
			comm.EncryptLib = null;
		}

		/// <summary>
		/// A null link counts as success and leaves NickName unchanged; only a failed send returns
		/// false.
		/// </summary>
		public override bool GetAmpNickName()
		{
			if (base.Comm == null)
			{
				return true;
			}
			ComGetA7AmpNickName comGetA7AmpNickName = new ComGetA7AmpNickName();
			if (!base.Comm.SendCommand(comGetA7AmpNickName))
			{
				P7Log.Print(P7LogTypes.Abnormal, "ニックネーム取得エラー", 1);
				return false;
			}
			this.NickName = comGetA7AmpNickName.NickName;
			return true;
		}

		/// <summary>
		/// Authenticates, runs the embed command under the execution right, then always closes the
		/// session. An exception is logged, the session is closed, and failure is reported.
		/// </summary>
		public bool DoAmpEmbededUncertified()
		{
			try
			{
				if (!this.AuthenticateAmp())
				{
					return false;
				}
				bool sent = false;
				// The embed command is sent only while the execution right is held, and the right
				// is released straight after the send.
				if (WelvarexManager.Instance.GetExecutionRight(this))
				{
					ComAmpEmbeded cmd = new ComAmpEmbeded();
					sent = (base.Comm != null && base.Comm.SendCommand(cmd));
					WelvarexManager.Instance.ReleaseExecutionRight(this);
				}
				A7SerialCom comm;
				if ((comm = (base.Comm as A7SerialCom)) != null)
				{
					this.ExecuteUnauthReq(comm);
				}
				if (!sent)
				{
					return false;
				}
			}
			catch (Exception ex)
			{
				P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
				A7SerialCom comm;
				// In the exception path the session is closed only when an encryption object is
				// still attached to the link.
				if ((comm = (base.Comm as A7SerialCom)) != null && comm.EncryptLib != null)
				{
					this.ExecuteUnauthReq(comm);
				}
				return false;
			}
			return true;
		}

		/// <summary>
		/// Reads the amp's current wave-graphic settings into a fresh parameter object instead of
		/// the base one. It reads each used channel and appends one scaled data set to
		/// WaveGraphicDataList.
		/// </summary>
		public override bool ReadCurrentMeasurementData()
		{
			WaveGraphicParameter waveGraphicParameter = new WaveGraphicParameter(this.ProductNo);
			if (!this.GetWaveGraphicParameter(waveGraphicParameter))
			{
				return false;
			}
			int[,] channelData = new int[waveGraphicParameter.MeasurementParameter.ChNum, (int)waveGraphicParameter.SamplingDataNum];
			ulong timeStamp = 0UL;
			for (byte channel = 0; channel < (byte)channelData.GetLength(0); channel += 1)
			{
				if (waveGraphicParameter.MeasurementParameter.IsUsed(channel))
				{
					int[] readData;
					byte errorCode;
					// Any non-zero error code fails here, unlike the polling handler, which treats
					// the pending bits as a wait.
					if (!this.SplitReadingWaveGraphic(channel, out timeStamp, out readData, out errorCode) || errorCode != 0)
					{
						return false;
					}
					for (int i = 0; i < readData.Length; i++)
					{
						channelData[(int)channel, i] = readData[i];
					}
				}
			}
			WaveGraphicData waveGraphicData = new WaveGraphicData(WaveGraphicData.DataType.Measurement, 0, this.DisplayName, DateTime.Now, timeStamp, this.ProductNo, this.SequenceNo);
			for (byte channel = 0; channel < waveGraphicParameter.MeasurementParameter.ChNum; channel += 1)
			{
				List<WaveGraphItem> waveGraphItemDB = WelvarexManager.Instance.GetWaveGraphItemDB(this.ProductNo, Motor.MotorType.Basic);
				if (waveGraphItemDB != null)
				{
					ushort waveItemId = waveGraphicParameter.MeasurementParameter.Channels[(int)channel];
					if (waveItemId != WaveGraphicMeasurementParameter.UnUsed)
					{
						// The DataList entry is added before the item lookup, so a channel whose
						// item is missing from the table keeps an empty list.
						waveGraphicData.DataList.Add(waveItemId, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());
						double scaling;
						if (waveItemId == WaveGraphicMeasurementParameter.DigitalSignal)
						{
							scaling = 1.0;
						}
						else
						{
							WaveGraphItem waveGraphItem = (from x in waveGraphItemDB
							where x.Id == (int)waveItemId
							select x).FirstOrDefault<WaveGraphItem>();
							if (waveGraphItem == null)
							{
								continue;
							}
							scaling = waveGraphItem.Scaling;
						}
						// The time step is SamplingCycle divided by 1,000,000: a cycle of 62500
						// gives 0.0625 per sample. Digital-signal channels keep their raw values
						// with scaling 1.0.
						double timeStep = waveGraphicParameter.BootParameter.SamplingCycle / 1000.0 / 1000.0;
						double time = 0.0;
						for (int j = 0; j < channelData.GetLength(1); j++)
						{
							WaveGraphicMeasurementGraphItem.MeasurementData measurementPoint = new WaveGraphicMeasurementGraphItem.MeasurementData
							{
								Time = time,
								Value = (double)channelData[(int)channel, j] * scaling
							};
							waveGraphicData.DataList[waveItemId].Add(measurementPoint);
							time += timeStep;
						}
					}
				}
			}
			waveGraphicData.WaveGraphicParameter = new WaveGraphicParameter(waveGraphicParameter);
			// Walks from newest to oldest and raises each Index that is below its position,
			// stopping at the first that is not. Indexes [5, 1, 0] from oldest become [5, 2, 1],
			// clearing 0 for the new entry.
			int position = 1;
			foreach (WaveGraphicData existingData in this.WaveGraphicDataList.Reverse<WaveGraphicData>())
			{
				if (existingData.Index >= position++)
				{
					break;
				}
				existingData.Index++;
			}
			this.WaveGraphicDataList.Add(waveGraphicData);
			return true;
		}

		/// <summary>
		/// Converts the time to the amp's timestamp format and, on success, stores that sent value
		/// locally.
		/// </summary>
		public bool SetTimestamp(DateTime time)
		{
			if (base.Comm == null)
			{
				return false;
			}
			ulong timeStamp = time.ConvertDateTimeToTimeStampA7Format();
			ComSetTimestamp cmd = new ComSetTimestamp(timeStamp);
			if (base.Comm != null && base.Comm.SendCommand(cmd))
			{
				this.TimeStamp = timeStamp;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Copies incidental items with ids 35, 37 and 38 from an alarm entry into its time fields;
		/// cnt must be a valid index into AlarmList.
		/// </summary>
		public override void SetAlarmOccurTimestamp(int cnt)
		{
			long occurTime = (from x in this.AlarmAndWarnings.AlarmList[cnt].IncidentalItemList
			where x.Id == 35
			select x).FirstOrDefault<IncidentalItem>().Value;
			this.AlarmAndWarnings.AlarmList[cnt].AlarmOccurTime = (ulong)occurTime;
			// Only the current alarm in slot 0 gets the two power-on fields; history entries
			// receive only the occurrence time.
			if (cnt != 0)
			{
				return;
			}
			long powerOnAccrualDetailTime = (from x in this.AlarmAndWarnings.AlarmList[cnt].IncidentalItemList
			where x.Id == 37
			select x).FirstOrDefault<IncidentalItem>().Value;
			long powerOnAccrualDetailCount = (from x in this.AlarmAndWarnings.AlarmList[cnt].IncidentalItemList
			where x.Id == 38
			select x).FirstOrDefault<IncidentalItem>().Value;
			this.AlarmAndWarnings.AlarmList[cnt].PowerOnAccrualDetailTime = (uint)powerOnAccrualDetailTime;
			this.AlarmAndWarnings.AlarmList[cnt].PowerOnAccrualDetailCount = (uint)powerOnAccrualDetailCount;
		}

		/// <summary>
		/// Re-reads the parameters from the amp, then snapshots the first axis's SettingParameters
		/// as LightParameter objects.
		/// </summary>
		public override List<WaveGraphicData.LightParameter> GetBackupParameters()
		{
			List<WaveGraphicData.LightParameter> backupParameters = new List<WaveGraphicData.LightParameter>();
			List<WaveGraphicData.LightParameter> result;
			try
			{
				base.ReadParameters(true, null);
				foreach (Parameter parameter in base.Childs[0].SettingParameters)
				{
					backupParameters.Add(new WaveGraphicData.LightParameter(parameter));
				}
				result = backupParameters;
			}
			catch (Exception ex)
			{
				P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
				// Any exception gives null rather than an empty list, so callers can tell a failed
				// read from an amp with no setting parameters.
				result = null;
			}
			return result;
		}

		public override bool AutoTuning(out A7TuningResult.TuningResultMonitors monitor)
		{
			// Start command 0 is sent with the base's mode, count, time and oscillation level, and
			// IsEnableProtective is sent as 1 or 0.
			ComA7Tuning comA7Tuning = new ComA7Tuning(0, base.AutoTuningMeasurementMode, (byte)base.AutoTuningMeasurementNum, (short)base.AutoTuningMeasurementTime, (byte)(this.IsEnableProtective ? 1 : 0), (short)base.OscillationDetectionLevel);
			if (!(base.Comm != null && base.Comm.SendCommand(comA7Tuning)))
			{
				monitor = default(A7TuningResult.TuningResultMonitors);
				return false;
			}
			monitor = comA7Tuning.TuningResult;
			return true;
		}

		/// <summary>
		/// Only startCommand varies; the other fields are sent as STOP or zero. The ref outputs are
		/// written only on success and keep the caller's values on failure.
		/// </summary>
		public override bool StartA7Tuning(short startCommand, ref byte statusMonitor, ref byte tuningError, ref short alert, ref A7TuningResult.TuningResultMonitors tuningResult)
		{
			AutoTuningMeasurementMode autoTuningMeasurementMode = AutoTuningMeasurementMode.STOP;
			byte autoTuningMeasurementNum = 0;
			short autoTuningMeasurementTime = 0;
			byte isProtectiveFunction = 0;
			short oscillationDetectionLevel = 0;
			ComA7Tuning comA7Tuning = new ComA7Tuning(startCommand, autoTuningMeasurementMode, autoTuningMeasurementNum, autoTuningMeasurementTime, isProtectiveFunction, oscillationDetectionLevel);
			P7Log.Print(P7LogTypes.Normal, string.Format("Send A7Tuning Command 開始指示＝{0}", startCommand), 1);
			if (base.Comm != null && base.Comm.SendCommand(comA7Tuning))
			{
				statusMonitor = comA7Tuning.StatusMonitor;
				tuningError = comA7Tuning.TuningError;
				alert = comA7Tuning.Alert;
				tuningResult = comA7Tuning.TuningResult;
				return true;
			}
			P7Log.Print(P7LogTypes.Abnormal, "Send A7Tuning Command Error", 1);
			return false;
		}

		/// <summary>
		/// Polling handler: each call reads every used channel and either waits, stops on error, or
		/// stores a finished data set and raises the receive event.
		/// </summary>
		protected override void GetWaveGraphicData(object sender, PollingEventArgs arg)
		{
			int[,] channelData = new int[base.WaveGraphicParameter.MeasurementParameter.ChNum, (int)base.WaveGraphicParameter.SamplingDataNum];
			bool isReadOk = true;
			bool isPending = false;
			ulong timeStamp = 0UL;
			for (byte channel = 0; channel < (byte)channelData.GetLength(0); channel += 1)
			{
				if (base.WaveGraphicParameter.MeasurementParameter.IsUsed(channel))
				{
					int[] readData;
					byte errorCode;
					bool isRead = this.SplitReadingWaveGraphic(channel, out timeStamp, out readData, out errorCode);
					// The first channel with a pending bit ends the loop; bit 4 sets Trigger and
					// takes precedence over bit 1, which sets Sampling. A failed read or any of
					// bits 2, 8, 16, 32, 64 or 128 sets Error.
					if (isRead && ((errorCode & 1) != 0 || (errorCode & 4) != 0))
					{
						isReadOk = true;
						isPending = true;
						if ((errorCode & 4) != 0)
						{
							this.WaveMeasurementStatus = WaveMeasurementStatus.Trigger;
							break;
						}
						if ((errorCode & 1) != 0)
						{
							this.WaveMeasurementStatus = WaveMeasurementStatus.Sampling;
							break;
						}
						this.WaveMeasurementStatus = WaveMeasurementStatus.Non;
						break;
					}
					else if (!isRead || (errorCode & 2) != 0 || (errorCode & 8) != 0 || (errorCode & 16) != 0 || (errorCode & 32) != 0 || (errorCode & 64) != 0 || (errorCode & 128) != 0)
					{
						isReadOk = false;
						this.WaveMeasurementStatus = WaveMeasurementStatus.Error;
						break;
					}
					else
					{
						for (int i = 0; i < readData.Length; i++)
						{
							channelData[(int)channel, i] = readData[i];
						}
					}
				}
			}
			// On error, all measuring flags are cleared before reading stops with false.
			if (!isReadOk)
			{
				this.IsMeasurementCompleted = false;
				this.IsMeasuring = false;
				this.IsMeasuringFromA7Tuning = false;
				this.IsMeasuringFromAITuning = false;
				base.StopReadingWaveGraphic(false);
				return;
			}
			// A pending result returns without building data or raising an event, so the next poll
			// reads again.
			if (isPending)
			{
				return;
			}
			WaveGraphicData waveGraphicData = new WaveGraphicData(WaveGraphicData.DataType.Measurement, 0, this.DisplayName, DateTime.Now, timeStamp, this.ProductNo, this.SequenceNo);
			for (byte channel = 0; channel < base.WaveGraphicParameter.MeasurementParameter.ChNum; channel += 1)
			{
				List<WaveGraphItem> waveGraphItemDB = WelvarexManager.Instance.GetWaveGraphItemDB(this.ProductNo, Motor.MotorType.Basic);
				if (waveGraphItemDB != null)
				{
					ushort waveItemId = base.WaveGraphicParameter.MeasurementParameter.Channels[(int)channel];
					if (waveItemId != WaveGraphicMeasurementParameter.UnUsed)
					{
						waveGraphicData.DataList.Add(waveItemId, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());
						double scaling;
						if (waveItemId == WaveGraphicMeasurementParameter.DigitalSignal)
						{
							scaling = 1.0;
						}
						else
						{
							WaveGraphItem waveGraphItem = (from x in waveGraphItemDB
							where x.Id == (int)waveItemId
							select x).FirstOrDefault<WaveGraphItem>();
							if (waveGraphItem == null)
							{
								continue;
							}
							scaling = waveGraphItem.Scaling;
						}
						double timeStep = (double)base.WaveGraphicParameter.BootParameter.SamplingCycle / 1000.0 / 1000.0;
						double time = 0.0;
						for (int j = 0; j < channelData.GetLength(1); j++)
						{
							WaveGraphicMeasurementGraphItem.MeasurementData measurementPoint = new WaveGraphicMeasurementGraphItem.MeasurementData
							{
								Time = time,
								Value = (double)channelData[(int)channel, j] * scaling
							};
							waveGraphicData.DataList[waveItemId].Add(measurementPoint);
							time += timeStep;
						}
					}
				}
			}
			waveGraphicData.WaveGraphicParameter = new WaveGraphicParameter(base.WaveGraphicParameter);
			// For a mock amp with a wave-data file path, the measured channels and parameters are
			// replaced by those loaded from the file; the file's other outputs are discarded.
			if (this.IsMock)
			{
				string mockWaveGraphDataFilePath = MockManager.Instance.GetMockWaveGraphDataFilePath();
				if (mockWaveGraphDataFilePath != string.Empty)
				{
					waveGraphicData.DataList.Clear();
					WaveGraphicData mockData;
					WaveGraphicMeasurementGraphItem.AxisRangeInfo axisRangeInfo;
					List<WaveGraphicMeasurementGraphItem.AxisRangeInfo> yRangeInfos;
					List<WaveGraphicParameter> presetSettings;
					double evaluationValue;
					double evaluationStartTime;
					WaveGraphFileViewState wgFileState;
					WgdFileIO.LoadWgd7File(mockWaveGraphDataFilePath, out mockData, out axisRangeInfo, out yRangeInfos, out presetSettings, out evaluationValue, out evaluationStartTime, out wgFileState);
					waveGraphicData.DataList = mockData.DataList;
					waveGraphicData.WaveGraphicParameter = new WaveGraphicParameter(mockData.WaveGraphicParameter);
				}
			}
			// Data from an A7 tuning run goes into the tuning result only and is not added to
			// WaveGraphicDataList or re-indexed.
			if (this.IsMeasuringFromA7Tuning)
			{
				A7TuningModel.Instance.Result.ResultWaveGraphicData = waveGraphicData;
			}
			else
			{
				int position = 1;
				foreach (WaveGraphicData existingData in base.WaveGraphicDataList.Reverse<WaveGraphicData>())
				{
					if (existingData.Index >= position++)
					{
						break;
					}
					existingData.Index++;
				}
				base.WaveGraphicDataList.Add(waveGraphicData);
			}
			this.IsMeasurementCompleted = true;
			// Single-trigger mode binds the data and stops with true, and saves auto-tuning data
			// unless the run came from AI tuning. Continuous mode re-sends the settings and stops
			// only if that fails. The event is raised in both cases.
			if (base.IsSingleTrigger)
			{
				bool isSaveAutoTuningData = !this.IsMeasuringFromAITuning;
				this.SetWaveGraphicBindingParameters(waveGraphicData, isSaveAutoTuningData);
				base.StopReadingWaveGraphic(true);
			}
			else if (!this.SetWaveGraphicParameter())
			{
				base.StopReadingWaveGraphic(false);
			}
			base.CallReceiveWaveGraphicEvent();
		}

		/// <summary>
		/// Writes the base measurement settings to the amp with Mode set to Write; GetWaveGraphic
		/// uses the same command with Mode set to Read.
		/// </summary>
		protected override bool SetWaveGraphic()
		{
			ComA7WaveGraphicMeasurement comA7WaveGraphicMeasurement = new ComA7WaveGraphicMeasurement
			{
				SendParameter = base.WaveGraphicParameter.MeasurementParameter
			};
			comA7WaveGraphicMeasurement.SendParameter.Mode = WaveGraphicMode.Write;
			return base.Comm != null && base.Comm.SendCommand(comA7WaveGraphicMeasurement);
		}

		protected override bool GetWaveGraphic(WaveGraphicParameter waveGraphicParameter)
		{
			ComA7WaveGraphicMeasurement comA7WaveGraphicMeasurement = new ComA7WaveGraphicMeasurement
			{
				SendParameter = waveGraphicParameter.MeasurementParameter
			};
			comA7WaveGraphicMeasurement.SendParameter.Mode = WaveGraphicMode.Read;
			if (base.Comm == null)
			{
				return false;
			}
			bool isRead = base.Comm != null && base.Comm.SendCommand(comA7WaveGraphicMeasurement);
			if (isRead)
			{
				// A real link replaces MeasurementParameter with a copy of the reply. A mock link
				// instead applies the first preset from the database, which must not be empty when
				// it is non-null.
				if (!(base.Comm is MockCom))
				{
					waveGraphicParameter.MeasurementParameter = new WaveGraphicMeasurementParameter(comA7WaveGraphicMeasurement.RecvParameter);
					return isRead;
				}
				List<PresetDataInfo> presetDataInfoDB = WelvarexManager.Instance.GetPresetDataInfoDB(this.ProductNo);
				if (presetDataInfoDB != null)
				{
					waveGraphicParameter.MeasurementParameter.SetPresetData(presetDataInfoDB[0]);
					return isRead;
				}
			}
			else
			{
				P7Log.Print(P7LogTypes.Abnormal, "測定データの取得に失敗", 1);
			}
			return isRead;
		}

		/// <summary>
		/// Probes block 0 of the Input data; bit 1 of ErrorResultCode in the reply sets isSampling.
		/// A servo alarm fails with MeasurementFaildError, and torque saturation still returns
		/// true.
		/// </summary>
		protected override bool CheckFFTSamplingFinished(out bool isSampling, out FftErrorFactor fftErrorFactor)
		{
			fftErrorFactor = FftErrorFactor.ConnectionFaildError;
			ComReadA7ExtendFFTData comReadA7ExtendFFTData = new ComReadA7ExtendFFTData(FftDataType.Input, 0);
			if (!(base.Comm != null && base.Comm.SendCommandForGetMotorError(comReadA7ExtendFFTData)))
			{
				isSampling = false;
				if (comReadA7ExtendFFTData.ResultIsServoAlarmError)
				{
					fftErrorFactor = FftErrorFactor.MeasurementFaildError;
				}
				return false;
			}
			if (comReadA7ExtendFFTData.ResultIsServoAlarmError)
			{
				fftErrorFactor = FftErrorFactor.MeasurementFaildError;
				isSampling = false;
				return false;
			}
			isSampling = ((1 & comReadA7ExtendFFTData.ErrorResultCode) == 1);
			if (comReadA7ExtendFFTData.ResultIsTorqueSaturationError)
			{
				fftErrorFactor = FftErrorFactor.TorqueSaturationError;
			}
			else
			{
				fftErrorFactor = FftErrorFactor.Normal;
			}
			return true;
		}

		/// <summary>
		/// Requests two history pages with the maker-mode flag and copies the entries into
		/// AlarmList from slot 1, leaving slot 0 for the current alarm.
		/// </summary>
		private bool GetAlarmHistory()
		{
			List<AlarmAndWarningsInfo.AlarmInfo> alarmInfos = new List<AlarmAndWarningsInfo.AlarmInfo>();
			// A failed page is skipped without logging, so a partial history is still written and
			// the method returns true.
			for (int i = 0; i < 2; i++)
			{
				ComGetAlarmHistories comGetAlarmHistories = new ComGetAlarmHistories(i, WelvarexManager.Instance.IsMakerMode);
				if (base.Comm != null && base.Comm.SendCommand(comGetAlarmHistories))
				{
					alarmInfos.AddRange(comGetAlarmHistories.AlarmInfos);
				}
			}
			// Entry j goes to slot j + 1: if the pages return 30 entries together, they fill slots
			// 1 to 30 of a 31-entry list.
			for (int j = 0; j < alarmInfos.Count; j++)
			{
				int slot = j + 1;
				this.AlarmAndWarnings.AlarmList[slot].AlarmNoMain = alarmInfos[j].AlarmNoMain;
				this.AlarmAndWarnings.AlarmList[slot].AlarmNoSub = alarmInfos[j].AlarmNoSub;
				this.AlarmAndWarnings.AlarmList[slot].AlarmNoFactor = alarmInfos[j].AlarmNoFactor;
				this.AlarmAndWarnings.AlarmList[slot].Time = alarmInfos[j].Time;
				this.AlarmAndWarnings.AlarmList[slot].TimeStamp = alarmInfos[j].TimeStamp;
				this.AlarmAndWarnings.AlarmList[slot].AlarmOccurTime = alarmInfos[j].AlarmOccurTime;
				this.AlarmAndWarnings.AlarmList[slot].PowerOnAccrualDetailTime = alarmInfos[j].PowerOnAccrualDetailTime;
				this.AlarmAndWarnings.AlarmList[slot].PowerOnAccrualDetailCount = alarmInfos[j].PowerOnAccrualDetailCount;
				this.AlarmAndWarnings.AlarmList[slot].RecoveryDetailTime = alarmInfos[j].RecoveryDetailTime;
				this.AlarmAndWarnings.AlarmList[slot].RecoveryDetailCount = alarmInfos[j].RecoveryDetailCount;
			}
			return true;
		}

		/// <summary>
		/// Challenge-response handshake: it closes any prior session, gets a challenge, computes
		/// the answer with the key chosen for the product, and sends it. On success it attaches the
		/// new encryption object to the link.
		/// </summary>
		private bool ExecAuthenticateAmp(A7SerialCom comm)
		{
			byte[] answer = null;
			if (comm.EncryptLib != null)
			{
				this.ExecuteUnauthReq(comm);
			}
			ComChallengeRequest comChallengeRequest = new ComChallengeRequest();
			if (!(base.Comm != null && base.Comm.SendCommand(comChallengeRequest)))
			{
				// SecurityExtendedErrorHandling may sleep and run AuthenticateAmp again, so a true
				// result for InvalidAuthStatus or InvalidCounter reflects that nested attempt. A
				// resend error returns false.
				if (!this.SecurityExtendedErrorHandling(comChallengeRequest.SecurityExtendedErrorCode, true))
				{
					return false;
				}
				if (comChallengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.RecieveReSendDataError)
				{
					return false;
				}
				if (comChallengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.InvalidAuthStatus || comChallengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.InvalidCounter)
				{
					return true;
				}
				return false;
			}
			// The challenge is copied to exactly ChallengeResponseDataSize bytes before being
			// handed to the encryption library.
			byte[] challenge = new byte[comChallengeRequest.ChallengeResponseDataSize];
			Array.Copy(comChallengeRequest.ChallengeResponse, challenge, comChallengeRequest.ChallengeResponseDataSize);
			EncryptDllClass encryptDllClass = new EncryptDllClass();
			// The key ID comes from the product number, or the series default returned by
			// GetProductNoOrDefault; a non-zero result stops the handshake.
			string keyProductNo = SeriesInfo.Instance.GetProductNoOrDefault(this.ProductNo);
			uint setIdResult = encryptDllClass.CRYPT_SetID(keyProductNo);
			if (setIdResult != 0U)
			{
				P7Log.Print(P7LogTypes.Abnormal, string.Format("鍵ID設定NG; エラーコード{0}", setIdResult), 1);
				return false;
			}
			List<string> list = new List<string>();
			// At most the first 64 challenge bytes are logged; the full answer is logged after the
			// call.
			for (int i = 0; i < challenge.Length && i < 64; i++)
			{
				list.Add(challenge[i].ToString());
			}
			P7Log.Print(P7LogTypes.Normal, "CRYPT_CharengeReqCmd()入力データ:" + string.Join(",", list), 1);
			uint challengeResult = encryptDllClass.CRYPT_CharengeReqCmd(ref challenge, ref answer);
			list.Clear();
			for (int j = 0; j < answer.Length; j++)
			{
				list.Add(answer[j].ToString());
			}
			P7Log.Print(P7LogTypes.Normal, "CRYPT_CharengeReqCmd()出力データ:" + string.Join(",", list), 1);
			// Non-zero results up to 3 are tolerated and the answer is still sent; results above 3
			// fail.
			if (challengeResult != 0U)
			{
				if (challengeResult > 3U)
				{
					P7Log.Print(P7LogTypes.Abnormal, "チャレンジ要求NG 戻り値:" + challengeResult.ToString(), 1);
					return false;
				}
			}
			else
			{
				P7Log.Print(P7LogTypes.Normal, "チャレンジ要求OK:" + challengeResult.ToString(), 1);
			}
			// A failed send gets the same retry handling as above; a reply with a non-zero
			// ErrorResultCode fails without any retry.
			ComAuthReq comAuthReq = new ComAuthReq(answer);
			if (!(base.Comm != null && base.Comm.SendCommand(comAuthReq)))
			{
				if (!this.SecurityExtendedErrorHandling(comChallengeRequest.SecurityExtendedErrorCode, true))
				{
					return false;
				}
				if (comChallengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.RecieveReSendDataError)
				{
					return false;
				}
				if (comChallengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.InvalidAuthStatus || comChallengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.InvalidCounter)
				{
					return true;
				}
				P7Log.Print(P7LogTypes.Abnormal, string.Format("認証要求NG; エラーコード{0}", comAuthReq.ErrorResultCode), 1);
				return false;
			}
			if (comAuthReq.ErrorResultCode != 0)
			{
				P7Log.Print(P7LogTypes.Abnormal, string.Format("認証要求NG; エラーコード{0}", comAuthReq.ErrorResultCode), 1);
				return false;
			}
			P7Log.Print(P7LogTypes.Normal, "認証要求OK", 1);
			// The link keeps this encryption object until ExecuteUnauthReq clears it.
			comm.EncryptLib = encryptDllClass;
			return true;
		}

		/// <summary>
		/// The link's integer error is cast to SecurityExtendedErrorCode and handled as not being a
		/// challenge request, so InvalidAuthStatus gets a single 1-second retry instead of the
		/// escalating back-off.
		/// </summary>
		private void OnConnectionChaned(object sender, int err)
		{
			SecurityExtendedErrorCode err2 = (SecurityExtendedErrorCode)err;
			this.SecurityExtendedErrorHandling(err2, false);
		}

		/// <summary>
		/// OK and resend errors need no action. InvalidCounter, and InvalidAuthStatus outside a
		/// challenge, wait 1 second and re-authenticate. Any unlisted code shows the auth dialog
		/// and marks the amp offline. All waits block the calling thread.
		/// </summary>
		private bool SecurityExtendedErrorHandling(SecurityExtendedErrorCode err, bool isChallengeReq = false)
		{
			switch (err)
			{
			case SecurityExtendedErrorCode.OK:
			case SecurityExtendedErrorCode.RecieveReSendDataError:
				return true;
			case SecurityExtendedErrorCode.InvalidAuthStatus:
			{
				if (!isChallengeReq)
				{
					Thread.Sleep(1000);
					return this.AuthenticateAmp();
				}
				// Each retry runs AuthenticateAmp, which can fail back into this branch with a
				// higher count: waits of 6, 12 and 18 seconds (36 in total) are followed by the
				// dialog, a reset to 0, and a return of false.
				int retryCount = this.challengeReqRetryCount;
				if (retryCount == 0)
				{
					Thread.Sleep(6000);
					this.challengeReqRetryCount++;
					bool authenticated = this.AuthenticateAmp();
					if (authenticated)
					{
						this.challengeReqRetryCount = 0;
					}
					return authenticated;
				}
				if (retryCount == 1)
				{
					Thread.Sleep(12000);
					this.challengeReqRetryCount++;
					bool authenticated = this.AuthenticateAmp();
					if (authenticated)
					{
						this.challengeReqRetryCount = 0;
					}
					return authenticated;
				}
				if (retryCount == 2)
				{
					Thread.Sleep(18000);
					this.challengeReqRetryCount++;
					bool authenticated = this.AuthenticateAmp();
					if (authenticated)
					{
						this.challengeReqRetryCount = 0;
					}
					return authenticated;
				}
				this.challengeReqRetryCount = 0;
				Application.Current.Dispatcher.Invoke(delegate()
				{
					string messageBoxText = Resources.MsgAuthNg;
					string title = Resources.TitleAuthNgMessageBox;
					MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, messageBoxText, Application.Current.MainWindow, MessageDialog.DefaultButton.OK, title, MessageDialog.MessageBoxIcon.Hand);
				});
				base.IsOnline = false;
				return false;
			}
			// No retry limit exists here; another InvalidCounter from the nested attempt leads to
			// another 1-second wait.
			case SecurityExtendedErrorCode.InvalidCounter:
				Thread.Sleep(1000);
				return this.AuthenticateAmp();
			}
			Application.Current.Dispatcher.Invoke(delegate()
			{
				string messageBoxText = Resources.MsgAuthNg;
				string title = Resources.TitleAuthNgMessageBox;
				MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, messageBoxText, Application.Current.MainWindow, MessageDialog.DefaultButton.OK, title, MessageDialog.MessageBoxIcon.Hand);
			});
			base.IsOnline = false;
			return false;
		}

		/// <summary>
		/// Builds one lambda per (group, number) pair and joins their bodies with OrElse into a
		/// single compiled predicate.
		/// </summary>
		private void CreateReloadParameterFilter()
		{
			List<Expression<Func<Parameter, bool>>> predicates = new List<Expression<Func<Parameter, bool>>>();
			foreach (ValueTuple<int, int> groupAndNumber in this.reloadParameterList)
			{
				int id = Parameter.GetId(groupAndNumber.Item1, groupAndNumber.Item2);
				// id is declared inside the loop, so each lambda keeps its own value, and each
				// term also requires IsEnable and ParentId below 0.
				predicates.Add((Parameter x) => x.Id == id && x.IsEnable && x.ParentId < 0);
			}
			// First() needs at least one pair; reloadParameterList is never empty as initialized.
			Expression<Func<Parameter, bool>> firstPredicate = predicates.First<Expression<Func<Parameter, bool>>>();
			System.Linq.Expressions.Expression body = firstPredicate.Body;
			ParameterExpression sharedParameter = firstPredicate.Parameters[0];
			foreach (Expression<Func<Parameter, bool>> predicate in from x in predicates.Skip(1)
			select x)
			{
				// Each lambda has its own ParameterExpression, so each body is rewritten to use
				// the first lambda's parameter. Otherwise the joined body would refer to
				// parameters the final lambda does not declare, and Compile would throw.
				body = System.Linq.Expressions.Expression.OrElse(body, new ParameterReplaceVisitor(predicate.Parameters[0], sharedParameter).Visit(predicate.Body));
			}
			// Terms are tested left to right and stop at the first match, so a parameter matching
			// pair (0, 4) is accepted after a single comparison.
			this.reloadParameterFilter = System.Linq.Expressions.Expression.Lambda<Func<Parameter, bool>>(body, new ParameterExpression[]
			{
				sharedParameter
			}).Compile();
		}

		public delegate void UpdateStatusEventHandler(object sender, EventArgs e);
	}
}
