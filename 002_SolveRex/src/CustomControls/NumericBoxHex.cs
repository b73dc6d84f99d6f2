/*
 * Turns a WPF text box into a hexadecimal editor for one integer whose width and signedness come
 * from eight boolean flags, with GetValueType choosing the active type from them. Typed characters
 * are screened one at a time in OnTextInput. TextValueInputed commits the whole text on Enter, on
 * losing keyboard focus and on an IsEnabled change: it parses the text as hex, checks it against
 * Minimum and Maximum, and then either stores it in the matching typed property or restores the
 * last stored value and raises an error event. Property-change callbacks redraw Text in
 * zero-padded uppercase hex whenever a stored value or a type flag changes.
 */
using SolriroCommon.Logs;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
	/// <summary>
	/// Each of the eight value properties binds two-way by default, so a value committed by
	/// TextValueInputed flows back to its binding source. Only the property for the active type is
	/// written on commit; the other seven keep whatever they held.
	/// </summary>
	public class NumericBoxHex : System.Windows.Controls.TextBox
	{
		/// <summary>
		/// 8bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsI8ValueProperty = DependencyProperty.Register(
			"IsI8Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 8bit符号なし対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsU8ValueProperty = DependencyProperty.Register(
			"IsU8Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 8bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty I8ValueProperty = DependencyProperty.Register(
			"I8Value",
			typeof(sbyte),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(sbyte.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 8bit符号なしの値を保持する
		/// </summary>
		public static readonly DependencyProperty U8ValueProperty = DependencyProperty.Register(
			"U8Value",
			typeof(byte),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(byte.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 16bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsI16ValueProperty = DependencyProperty.Register(
			"IsI16Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 16bit符号なし対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsU16ValueProperty = DependencyProperty.Register(
			"IsU16Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 16bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty I16ValueProperty = DependencyProperty.Register(
			"I16Value",
			typeof(Int16),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(Int16.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 16bit符号なしの値を保持する
		/// </summary>
		public static readonly DependencyProperty U16ValueProperty = DependencyProperty.Register(
			"U16Value",
			typeof(UInt16),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(UInt16.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 32bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsI32ValueProperty = DependencyProperty.Register(
			"IsI32Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 32bit符号なし対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsU32ValueProperty = DependencyProperty.Register(
			"IsU32Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 32bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty I32ValueProperty = DependencyProperty.Register(
			"I32Value",
			typeof(Int32),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(Int32.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 32bit符号なしの値を保持する
		/// </summary>
		public static readonly DependencyProperty U32ValueProperty = DependencyProperty.Register(
			"U32Value",
			typeof(UInt32),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(UInt32.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 64bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsI64ValueProperty = DependencyProperty.Register(
			"IsI64Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 64bit符号なし対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty IsU64ValueProperty = DependencyProperty.Register(
			"IsU64Value",
			typeof(bool),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(false, new PropertyChangedCallback(DecimalPlacesPropertyChanged)));

		/// <summary>
		/// 64bit符号あり対象の値を保持する
		/// </summary>
		public static readonly DependencyProperty I64ValueProperty = DependencyProperty.Register(
			"I64Value",
			typeof(Int64),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(Int64.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 64bit符号なしの値を保持する
		/// </summary>
		public static readonly DependencyProperty U64ValueProperty = DependencyProperty.Register(
			"U64Value",
			typeof(UInt64),
			typeof(NumericBoxHex),
			new FrameworkPropertyMetadata(UInt64.MaxValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(ValuePropertyChanged)));

		/// <summary>
		/// 入力可能な最小値
		/// </summary>
		public static readonly DependencyProperty MinimumProperty =
			DependencyProperty.Register("Minimum", typeof(double), typeof(NumericBoxHex), new PropertyMetadata(double.MinValue));

		/// <summary>
		/// 入力可能な最大値
		/// </summary>
		public static readonly DependencyProperty MaximumProperty =
			DependencyProperty.Register("Maximum", typeof(double), typeof(NumericBoxHex), new PropertyMetadata(double.MaxValue));

		/// <summary>
		/// 数値種別
		/// 帯域判別用なので順序は変更禁止
		/// </summary>
		public enum ValueType : int
		{
			/// <summary>
			/// The member order matches the index order of the flag arrays built before each
			/// GetValueType call, from IsI8Value at 0 through IsU64Value at 7, and GetValueType's
			/// case labels rely on that order.
			/// </summary>
			I8,
			U8,
			I16,
			U16,
			I32,
			U32,
			I64,
			U64,
		}

		/// <summary>
		/// 拡張数値キーパッドにからのインプットであるか
		/// </summary>
		protected bool IsNumericKeypad { get; set; } = false;

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public NumericBoxHex() : base()
		{
			// IMEを無効とする
			System.Windows.Input.InputMethod.SetIsInputMethodEnabled(this, false);

			// IsEnabled変更時
			this.IsEnabledChanged += OnIsEnabledChanged;

			// WPF only opens a tooltip when ToolTip is non-null, so an empty string is set here so
			// that OnToolTipOpening can run and fill in the real text.
			this.ToolTip = string.Empty;
		}

		/// <summary>
		/// [Event] 変換が不正な場合に起動
		/// </summary>
		public event Action<NumericBoxHex, string, System.Windows.Input.KeyboardFocusChangedEventArgs> InputValidationError;

		/// <summary>
		/// [Event] 範囲外の時に起動
		/// </summary>
		public event Action<NumericBoxHex, double, System.Windows.Input.KeyboardFocusChangedEventArgs> InputRageError;

		// bit数が判別できるものはそれを用いる

		// 符号あり８bitで表示
		public bool IsI8Value
		{
			// Setting any of the eight flags runs DecimalPlacesPropertyChanged, which redraws Text
			// from the stored value of whichever type is active afterwards.
			get { return (bool)this.GetValue(IsI8ValueProperty); }
			set { this.SetValue(IsI8ValueProperty, value); }
		}

		// 符号なし８bitで表示
		public bool IsU8Value
		{
			get { return (bool)this.GetValue(IsU8ValueProperty); }
			set { this.SetValue(IsU8ValueProperty, value); }
		}

		// 符号あり８bitの値
		public sbyte I8Value
		{
			// Defaults to sbyte.MaxValue through the property metadata. Setting a different value
			// runs ValuePropertyChanged, which rewrites Text.
			get { return (sbyte)this.GetValue(I8ValueProperty); }
			set { this.SetValue(I8ValueProperty, value); }
		}

		// 符号なし８bitの値
		public byte U8Value
		{
			get { return (byte)this.GetValue(U8ValueProperty); }
			set { this.SetValue(U8ValueProperty, value); }
		}

		// 符号あり１６bitで表示
		public bool IsI16Value
		{
			get { return (bool)this.GetValue(IsI16ValueProperty); }
			set { this.SetValue(IsI16ValueProperty, value); }
		}

		// 符号なし１６bitで表示
		public bool IsU16Value
		{
			get { return (bool)this.GetValue(IsU16ValueProperty); }
			set { this.SetValue(IsU16ValueProperty, value); }
		}

		// 符号あり１６bitの値
		public Int16 I16Value
		{
			get { return (Int16)this.GetValue(I16ValueProperty); }
			set { this.SetValue(I16ValueProperty, value); }
		}

		// 符号なし１６bitの値
		public UInt16 U16Value
		{
			get { return (UInt16)this.GetValue(U16ValueProperty); }
			set { this.SetValue(U16ValueProperty, value); }
		}

		// 符号あり３２bitで表示
		public bool IsI32Value
		{
			get { return (bool)this.GetValue(IsI32ValueProperty); }
			set { this.SetValue(IsI32ValueProperty, value); }
		}

		// 符号なし３２bitで表示
		public bool IsU32Value
		{
			get { return (bool)this.GetValue(IsU32ValueProperty); }
			set { this.SetValue(IsU32ValueProperty, value); }
		}

		// 符号あり３２bitの値
		public Int32 I32Value
		{
			get { return (Int32)this.GetValue(I32ValueProperty); }
			set { this.SetValue(I32ValueProperty, value); }
		}

		// 符号なし３２bitの値
		public UInt32 U32Value
		{
			get { return (UInt32)this.GetValue(U32ValueProperty); }
			set { this.SetValue(U32ValueProperty, value); }
		}

		// 符号あり６４bitで表示
		public bool IsI64Value
		{
			get { return (bool)this.GetValue(IsI64ValueProperty); }
			set { this.SetValue(IsI64ValueProperty, value); }
		}

		// 符号なし６４bitで表示
		public bool IsU64Value
		{
			get { return (bool)this.GetValue(IsU64ValueProperty); }
			set { this.SetValue(IsU64ValueProperty, value); }
		}

		// 符号あり６４bitの値
		public Int64 I64Value
		{
			get { return (Int64)this.GetValue(I64ValueProperty); }
			set { this.SetValue(I64ValueProperty, value); }
		}

		// 符号なし６４bitの値
		public UInt64 U64Value
		{
			get { return (UInt64)this.GetValue(U64ValueProperty); }
			set { this.SetValue(U64ValueProperty, value); }
		}

		/// <summary>
		/// 入力可能な最大値
		/// </summary>
		public double Maximum
		{
			// TextValueInputed compares this as a double against the parsed value. Left at its
			// default of double.MaxValue, it also tells SetToolTip to show the type's own maximum
			// instead.
			get { return (double)GetValue(MaximumProperty); }
			set { SetValue(MaximumProperty, value); }
		}

		/// <summary>
		/// 入力可能な最小値
		/// </summary>
		public double Minimum
		{
			// A value of 0 or more also blocks typing the culture's negative sign in OnTextInput.
			// The default of double.MinValue makes SetToolTip show the type's own minimum.
			get { return (double)GetValue(MinimumProperty); }
			set { SetValue(MinimumProperty, value); }
		}

#pragma warning disable 1591

		/// <summary>
		/// Scans the flags from index 7 down to 0 and returns the first set one, so the highest
		/// index wins when several are set. With IsU8Value (index 1) and IsI32Value (index 4) both
		/// true, the result is I32. With none set, the loop reaches -1 and returns I64. The array
		/// must hold at least eight entries, and it is only read here.
		/// </summary>
		protected static ValueType GetValueType(ref bool[] settings)
		{
			// 下位から順に確認する
			for (int i = 7; i >= -1; i--)
			{
				// 下位までいったのでdefault値
				if (i == -1)
				{
					return ValueType.I64;
				}

				// 優先度が高いものを先に判別しているので
				// ループしている最中に発見したら終了する
				if (settings[i])
				{
					switch (i)
					{
						case 0:
							return ValueType.I8;

						case 1:
							return ValueType.U8;

						case 2:
							return ValueType.I16;

						case 3:
							return ValueType.U16;

						case 4:
							return ValueType.I32;

						case 5:
							return ValueType.U32;

						case 6:
							return ValueType.I64;

						case 7:
							return ValueType.U64;
					}
				}
			}

			// 来ないはず
			return ValueType.I64;
		}

		/// <summary>
		/// Converts wide characters to their narrow forms through the Visual Basic StrConv
		/// function, passing 1041 as its locale ID, so full-width hex digits can still be parsed.
		/// If StrConv throws, the exception is logged with the current culture's LCID and str keeps
		/// its old contents. All eight TryParse helpers below ignore the returned flag.
		/// </summary>
		protected static bool StringNarrow(ref string str)
		{
			try
			{
				// 半角文字を
				str = Microsoft.VisualBasic.Strings.StrConv(str, Microsoft.VisualBasic.VbStrConv.Narrow, 1041);
			}
			catch (Exception e)
			{
				SolriroLog.Print(LogLevels.Error, LogTypes.Exception, string.Format(
					"Exception in Microsoft.VisualBasic.Strings.StrConv(Current LCID:{0})\n{1}\n{2}",
					Thread.CurrentThread.CurrentCulture.LCID.ToString(),
					e.Message,
					e.StackTrace
					));

				return false;
			}

			return true;
		}

		/// <summary>
		/// HexNumber accepts only hex digits with optional surrounding white space, so a sign or an
		/// 0x prefix fails. Parsing into a signed type reads the digits as a two's-complement bit
		/// pattern: "FF" gives -1 and "80" gives -128. "100" overflows and returns false, and an
		/// empty string also fails.
		/// </summary>
		protected static bool I8TryParse(ref string str, out sbyte value)
		{
			value = 0;

			// str is the caller's variable by reference, so the narrowed text replaces it.
			// ConvertTextToValue passes its own parameter, so Text itself is never changed by this
			// step.
			StringNarrow(ref str);

			if (!sbyte.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Same pattern for byte: "FF" gives 255 and "100" overflows and fails.
		/// </summary>
		protected static bool U8TryParse(ref string str, out byte value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!byte.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Up to four significant digits fit: "FFFF" gives -1 and "8000" gives -32768.
		/// </summary>
		protected static bool I16TryParse(ref string str, out short value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!short.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Unsigned 16-bit: "FFFF" gives 65535, and a fifth significant digit fails.
		/// </summary>
		protected static bool U16TryParse(ref string str, out ushort value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!ushort.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Up to eight significant digits fit: "FFFFFFFF" gives -1 and "80000000" gives
		/// Int32.MinValue.
		/// </summary>
		protected static bool I32TryParse(ref string str, out int value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!int.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Unsigned 32-bit: "FFFFFFFF" gives 4294967295, and a ninth significant digit fails.
		/// </summary>
		protected static bool U32TryParse(ref string str, out uint value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!uint.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Up to sixteen significant digits fit, and digits with the top bit set come out negative.
		/// </summary>
		protected static bool I64TryParse(ref string str, out long value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!long.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Up to sixteen significant digits fit; a seventeenth overflows and fails.
		/// </summary>
		protected static bool U64TryParse(ref string str, out ulong value)
		{
			value = 0;

			StringNarrow(ref str);

			if (!ulong.TryParse(str, NumberStyles.HexNumber, CultureInfo.CurrentCulture, out value))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Unboxes value to the exact type named by valueType, so the boxed object must be of that
		/// type; a boxed int passed with I8, for example, throws InvalidCastException. The output
		/// is padded to the type's width at two digits per byte: (byte)10 gives "0A" and (short)-1
		/// gives "FFFF". Negative values print as their two's-complement bits, which the TryParse
		/// helpers read back to the same number.
		/// </summary>
		protected static string ConvertValueToHexText(object value, ValueType valueType)
		{
			switch (valueType)
			{
				case ValueType.I8:
					return ((sbyte)value).ToString("X2");

				case ValueType.U8:
					return ((byte)value).ToString("X2");

				case ValueType.I16:
					return ((short)value).ToString("X4");

				case ValueType.U16:
					return ((ushort)value).ToString("X4");

				case ValueType.I32:
					return ((int)value).ToString("X8");

				case ValueType.U32:
					return ((uint)value).ToString("X8");

				case ValueType.I64:
					return ((long)value).ToString("X16");

				case ValueType.U64:
					return ((ulong)value).ToString("X16");
			}

			// Reached only for a valueType outside the eight named members, and it then unboxes as
			// ulong.
			return ((ulong)value).ToString("X16");
		}

		/// <summary>
		/// Casts the double to the active type, truncating toward zero, before formatting. With U8,
		/// a Minimum of 10.7 gives "0A"; with I8, a Minimum of -1 gives "FF". SetToolTip uses this
		/// to show the limits in the same notation as Text.
		/// </summary>
		protected static string ConvertDoubleValueToHexText(double value, ValueType valueType)
		{
			switch (valueType)
			{
				case ValueType.I8:
					return ((sbyte)value).ToString("X2");

				case ValueType.U8:
					return ((byte)value).ToString("X2");

				case ValueType.I16:
					return ((short)value).ToString("X4");

				case ValueType.U16:
					return ((ushort)value).ToString("X4");

				case ValueType.I32:
					return ((int)value).ToString("X8");

				case ValueType.U32:
					return ((uint)value).ToString("X8");

				case ValueType.I64:
					return ((long)value).ToString("X16");

				case ValueType.U64:
					return ((ulong)value).ToString("X16");
			}

			return ((ulong)value).ToString("X16");
		}

		/// <summary>
		/// On success, value holds a boxed integer of exactly the type valueType names, which the
		/// casts in TextValueInputed and ConvertValueToHexText depend on. On failure, value is null
		/// and false is returned, so callers must test the result before using value. Any valueType
		/// outside the named members falls into the U64 parse.
		/// </summary>
		protected bool ConvertTextToValue(string text, ValueType valueType, out object value)
		{
			switch (valueType)
			{
				case ValueType.I8:
					{
						sbyte temp;
						if (I8TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					// A case only breaks out when its parse failed, which leads to the shared null
					// result below.
					break;

				case ValueType.U8:
					{
						byte temp;
						if (U8TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;

				case ValueType.I16:
					{
						Int16 temp;
						if (I16TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;

				case ValueType.U16:
					{
						UInt16 temp;
						if (U16TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;

				case ValueType.I32:
					{
						Int32 temp;
						if (I32TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;

				case ValueType.U32:
					{
						UInt32 temp;
						if (U32TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;

				case ValueType.I64:
					{
						Int64 temp;
						if (I64TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;

				case ValueType.U64:
				default:
					{
						UInt64 temp;
						if (U64TryParse(ref text, out temp))
						{
							value = temp;
							return true;
						}
					}
					break;
			}

			value = null;

			return false;
		}

#pragma warning restore 1591

		/// <summary>
		/// 不要キーとエンターキーの処理を行う
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPreviewKeyDown(KeyEventArgs e)
		{
			// Hexでは不要キーをハンドルしたことにする
			// スペースとマイナスキー
			if (e.Key == Key.Space || e.Key == Key.Subtract || e.Key == Key.OemMinus)
			{
				// Space and both minus keys are marked handled, since the hex text used here
				// carries no sign and no gaps.
				e.Handled = true;
			}
			// エンターキー
			else if (e.Key == Key.Return)
			{
				// 入力確定イベントを呼ぶ
				TextValueInputed(null);
				// 入力した文字を反転状態にする
				this.SelectAll();
			}

			// The event is passed on to OnKeyDown whether or not it was handled above.
			this.OnKeyDown(e);
		}

		/// <summary>
		/// 文字列入力時
		/// </summary>
		/// <param name="e"></param>
		protected override void OnTextInput(TextCompositionEventArgs e)
		{
			// futureText is the current text with the selection cut out, which is what stays
			// around the caret once the typed text replaces the selection. The typed characters
			// are not included. With Text "1A2B", the caret at 1 and a selection length of 2,
			// futureText is "1B".
			string futureText = Text.Remove(CaretIndex, SelectionLength);
			// Only the newly typed characters are checked below, not the whole resulting text, so
			// length and overflow are left for TextValueInputed to catch.
			string temp = e.Text;

			if (e.Text == CultureInfo.CurrentCulture.NumberFormat.NegativeSign)
			{
				// 最小値が0以上なら負符号入力不可
				if (Minimum >= 0)
				{
					// With the default Minimum of double.MinValue this test is false, and the
					// caret-position and duplicate checks below decide instead.
					e.Handled = true;
				}
				// 負符号をカーソルがいじるとおかしいので先頭以外には入力不可
				else if (CaretIndex > 0)
				{
					e.Handled = true;
				}
				// 負符号は1つのみ許可
				else if (futureText.Contains(e.Text))
				{
					// Rejects a second sign when the remaining text already holds one.
					e.Handled = true;
				}
			}
			// 小数点は入力不可
			else if (e.Text == CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
			{
				// Only the current culture's separator is caught here; any other punctuation falls
				// through and fails the hex check below.
				e.Handled = true;
			}
			else
			{
				// 負符号の前には入力不可
				if (futureText.Contains(CultureInfo.CurrentCulture.NumberFormat.NegativeSign) && CaretIndex == 0)
				{
					// Typing at position 0 while a sign is already present would push the sign
					// away from the front, so it is blocked.
					e.Handled = true;
				}
				// きちんと変換できる文字列か
				else
				{
					// The index order must match ValueType, because GetValueType maps index i to
					// the i-th member.
					bool[] settings = { IsI8Value, IsU8Value, IsI16Value, IsU16Value, IsI32Value, IsU32Value, IsI64Value, IsU64Value };
					var valueType = GetValueType(ref settings);

					object value;
					// A single hex digit parses in every type, so this lets 0-9, a-f and A-F
					// through, along with their full-width forms after StringNarrow, and rejects
					// anything else; for example, "G" fails.
					if (!ConvertTextToValue(temp, valueType, out value))
					{
						e.Handled = true;
					}
				}
			}

			// 親クラスの関数処理が終わってから(プロパティに反映される前に)変更する
			base.OnTextInput(e);
		}

		/// <summary>
		/// Selecting everything on focus lets the next typed entry replace the whole value.
		/// </summary>
		protected override void OnGotFocus(RoutedEventArgs e)
		{
			// 中身を選択状態にしておく
			this.SelectAll();

			base.OnGotFocus(e);
		}

		protected override void OnPreviewMouseDown(MouseButtonEventArgs e)
		{
			// テキストエリアにフォーカスがない状態
			if (!this.IsKeyboardFocusWithin)
			{
				// テキストエリアにフォーカスを当てる
				this.Focus();

				// This only runs when focus was not already inside the box. Marking the mouse-down
				// handled stops the click from placing the caret, which would undo the select-all
				// done when focus arrived. The step is skipped when IsNumericKeypad is set.
				if (!IsNumericKeypad)
				{
					// ここでハンドルするとクリック前の状態へ戻りづらい
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// 入力処理
		/// </summary>
		/// <param name="e"></param>
		protected void TextValueInputed(System.Windows.Input.KeyboardFocusChangedEventArgs e)
		{
			// The stored value of each type is read before parsing. On rejection, Text is redrawn
			// from the one for the active type, so the box reverts to the last committed value.
			sbyte i8_value = I8Value;
			byte u8_value = U8Value;
			Int16 i16_value = I16Value;
			UInt16 u16_value = U16Value;
			Int32 i32_value = I32Value;
			UInt32 u32_value = U32Value;
			Int64 i64_value = I64Value;
			UInt64 u64_value = U64Value;

			bool[] settings = { IsI8Value, IsU8Value, IsI16Value, IsU16Value, IsI32Value, IsU32Value, IsI64Value, IsU64Value };
			var valueType = GetValueType(ref settings);

			// 入力内容を数値に変更
			object tempValue;
			// The whole text is parsed here, so overflow is caught at this point: "1FF" with U8
			// fails and is treated as invalid input.
			bool ret = ConvertTextToValue(Text, valueType, out tempValue);

			// 入力検証
			if (!ret)
			{
				// 入力前の内容に戻す
				string saveInputValue = Text;
				// Each branch restores Text and then raises InputValidationError with the rejected
				// text and the focus arguments. Those arguments are null when the commit came from
				// Enter or an IsEnabled change.
				switch (valueType)
				{
					case ValueType.I8:
						Text = ConvertValueToHexText(i8_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.U8:
						Text = ConvertValueToHexText(u8_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.I16:
						Text = ConvertValueToHexText(i16_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.U16:
						Text = ConvertValueToHexText(u16_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.I32:
						Text = ConvertValueToHexText(i32_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.U32:
						Text = ConvertValueToHexText(u32_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.I64:
						Text = ConvertValueToHexText(i64_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;

					case ValueType.U64:
					default:
						Text = ConvertValueToHexText(u64_value, valueType);
						if (InputValidationError != null)
						{
							InputValidationError(this, saveInputValue, e);
						}
						break;
				}
			}
			else
			{
				// The boxed integer goes through its decimal string into a double, so one range
				// test serves all eight types. Signed types keep their sign: "FF" is tested as -1
				// under I8 but as 255 under U8.
				double value = double.Parse(tempValue.ToString());

				// 範囲チェックする
				// 範囲外なら元に戻す
				if ((value < Minimum) || (Maximum < value))
				{
					// Each branch restores Text and raises InputRageError with the parsed value as
					// a double. With Minimum at 0 under I8, the text "80" gives -128 and lands
					// here.
					switch (valueType)
					{
						case ValueType.I8:
							Text = ConvertValueToHexText(i8_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.U8:
							Text = ConvertValueToHexText(u8_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.I16:
							Text = ConvertValueToHexText(i16_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.U16:
							Text = ConvertValueToHexText(u16_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.I32:
							Text = ConvertValueToHexText(i32_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.U32:
							Text = ConvertValueToHexText(u32_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.I64:
							Text = ConvertValueToHexText(i64_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;

						case ValueType.U64:
						default:
							Text = ConvertValueToHexText(u64_value, valueType);
							if (InputRageError != null)
							{
								InputRageError(this, value, e);
							}
							break;
					}
				}
				// 範囲内なら確定
				else
				{
					// 数値変換して変更を適用
					switch (valueType)
					{
						// Setting the typed property fires ValuePropertyChanged only when the
						// value actually changes, and that rewrites Text. The next line formats
						// Text again, so it is normalised even when the value is unchanged: under
						// U16, typed "a" becomes "000A".
						case ValueType.I8:
							I8Value = (sbyte)tempValue;
							Text = ConvertValueToHexText(I8Value, valueType);
							break;

						case ValueType.U8:
							U8Value = (byte)tempValue;
							Text = ConvertValueToHexText(U8Value, valueType);
							break;

						case ValueType.I16:
							I16Value = (Int16)tempValue;
							Text = ConvertValueToHexText(I16Value, valueType);
							break;

						case ValueType.U16:
							U16Value = (UInt16)tempValue;
							Text = ConvertValueToHexText(U16Value, valueType);
							break;

						case ValueType.I32:
							I32Value = (Int32)tempValue;
							Text = ConvertValueToHexText(I32Value, valueType);
							break;

						case ValueType.U32:
							U32Value = (UInt32)tempValue;
							Text = ConvertValueToHexText(U32Value, valueType);
							break;

						case ValueType.I64:
							I64Value = (Int64)tempValue;
							Text = ConvertValueToHexText(I64Value, valueType);
							break;

						case ValueType.U64:
							U64Value = (UInt64)tempValue;
							Text = ConvertValueToHexText(U64Value, valueType);
							break;
					}
				}
			}
		}

		/// <summary>
		/// フォーカスが外れた場合、入力内容を確定し文字を上書きする
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPreviewLostKeyboardFocus(System.Windows.Input.KeyboardFocusChangedEventArgs e)
		{
			// 入力された文字を確定式、上書きする
			TextValueInputed(e);

			// Committing before the base call lets InputValidationError and InputRageError
			// handlers, which receive e, set e.Handled to keep focus in the box. When that
			// happens, the text is selected again for the next attempt.
			base.OnPreviewLostKeyboardFocus(e);

			// 中身を選択状態にしておく
			if (e.Handled)
			{
				this.SelectAll();
			}
		}

		protected override void OnToolTipOpening(System.Windows.Controls.ToolTipEventArgs e)
		{
			// The tooltip is rebuilt each time it opens, so it shows the current Text, type and
			// limits.
			SetToolTip();
		}

		/// <summary>
		/// ツールチップ文字を設定する
		/// </summary>
		protected void SetToolTip()
		{
			string tollTip;
			bool[] settings = { IsI8Value, IsU8Value, IsI16Value, IsU16Value, IsI32Value, IsU32Value, IsI64Value, IsU64Value };
			var valueType = GetValueType(ref settings);

			// 最小値
			string minValue;
			// 既定値を使う
			if (Minimum == double.MinValue)
			{
				// A Minimum still at its default means no limit was set, so the type's own minimum
				// is shown: "80" for I8 and "0000" for U16.
				minValue = GetMinValueString(valueType);
			}
			// 設定された値を使う
			else
			{
				minValue = ConvertDoubleValueToHexText(Minimum, valueType);
			}

			// 最大値
			string maxValue;
			// 既定値を使う
			if (Maximum == double.MaxValue)
			{
				// Likewise, a default Maximum shows the type's own maximum: "7F" for I8 and "FFFF"
				// for U16.
				maxValue = GetMaxValueString(valueType);

			}
			// 設定された値を使う
			else
			{
				maxValue = ConvertDoubleValueToHexText(Maximum, valueType);
			}

			// 設定値と、入力可能な最小値、最大値を格納する
			this.ToolTip = string.Format(
				"{0}\n({1} - {2})",
				Text, minValue, maxValue
				);
		}

		/// <summary>
		/// Signed minimums print in two's-complement form, so Int32.MinValue shows as "80000000";
		/// unsigned minimums are all zeros at the type's width.
		/// </summary>
		protected string GetMinValueString(ValueType valueType)
		{
			switch (valueType)
			{
				case ValueType.I8:
					return sbyte.MinValue.ToString("X2");

				case ValueType.U8:
					return byte.MinValue.ToString("X2");

				case ValueType.I16:
					return Int16.MinValue.ToString("X4");

				case ValueType.U16:
					return UInt16.MinValue.ToString("X4");

				case ValueType.I32:
					return Int32.MinValue.ToString("X8");

				case ValueType.U32:
					return UInt32.MinValue.ToString("X8");

				case ValueType.I64:
					return Int64.MinValue.ToString("X16");

				case ValueType.U64:
					return UInt64.MinValue.ToString("X16");
			}

			return UInt64.MinValue.ToString("X16");
		}

		/// <summary>
		/// Int16.MaxValue gives "7FFF" and UInt32.MaxValue gives "FFFFFFFF"; the fallback after the
		/// switch matches the U64 case.
		/// </summary>
		protected string GetMaxValueString(ValueType valueType)
		{
			switch (valueType)
			{
				case ValueType.I8:
					return sbyte.MaxValue.ToString("X2");

				case ValueType.U8:
					return byte.MaxValue.ToString("X2");

				case ValueType.I16:
					return Int16.MaxValue.ToString("X4");

				case ValueType.U16:
					return UInt16.MaxValue.ToString("X4");

				case ValueType.I32:
					return Int32.MaxValue.ToString("X8");

				case ValueType.U32:
					return UInt32.MaxValue.ToString("X8");

				case ValueType.I64:
					return Int64.MaxValue.ToString("X16");

				case ValueType.U64:
					return UInt64.MaxValue.ToString("X16");
			}

			return UInt64.MaxValue.ToString("X16");
		}

#pragma warning disable 1591

		/// <summary>
		/// Valueが変更時に呼ばれるイベント
		/// </summary>
		/// <param name="d"></param>
		/// <param name="e"></param>
		static void ValuePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			// Runs for a change to any of the eight value properties, not only the active one. The
			// new value's decimal string is parsed back as the active type, and a failed parse
			// leaves the out value at 0, so Text becomes zeros at that width. Under I16, setting
			// I16Value to -2 makes Text "FFFE".
			NumericBoxHex numericUpDown = d as NumericBoxHex;
			// キャスト成功したら
			if (numericUpDown != null)
			{
				bool[] settings = { numericUpDown.IsI8Value, numericUpDown.IsU8Value, numericUpDown.IsI16Value, numericUpDown.IsU16Value, numericUpDown.IsI32Value, numericUpDown.IsU32Value, numericUpDown.IsI64Value, numericUpDown.IsU64Value };
				var valueType = GetValueType(ref settings);
				var strValue = e.NewValue.ToString();

				switch (valueType)
				{
					case ValueType.I8:
						sbyte i8_value;
						sbyte.TryParse(strValue, out i8_value);

						numericUpDown.Text = ConvertValueToHexText(i8_value, valueType);
						break;

					case ValueType.U8:
						byte u8_value;
						byte.TryParse(strValue, out u8_value);

						numericUpDown.Text = ConvertValueToHexText(u8_value, valueType);
						break;

					case ValueType.I16:
						Int16 i16_value;
						Int16.TryParse(strValue, out i16_value);

						numericUpDown.Text = ConvertValueToHexText(i16_value, valueType);
						break;

					case ValueType.U16:
						UInt16 u16_value;
						UInt16.TryParse(strValue, out u16_value);

						numericUpDown.Text = ConvertValueToHexText(u16_value, valueType);
						break;

					case ValueType.I32:
						Int32 i32_value;
						Int32.TryParse(strValue, out i32_value);

						numericUpDown.Text = ConvertValueToHexText(i32_value, valueType);
						break;

					case ValueType.U32:
						UInt32 u32_value;
						UInt32.TryParse(strValue, out u32_value);

						numericUpDown.Text = ConvertValueToHexText(u32_value, valueType);
						break;

					case ValueType.I64:
						Int64 i64_value;
						Int64.TryParse(strValue, out i64_value);

						numericUpDown.Text = ConvertValueToHexText(i64_value, valueType);
						break;

					case ValueType.U64:
					default:
						UInt64 u64_value;
						UInt64.TryParse(strValue, out u64_value);

						numericUpDown.Text = ConvertValueToHexText(u64_value, valueType);
						break;
				}
			}
		}

		/// <summary>
		/// 表示するビット数が変更された時呼ばれるメソッド
		/// </summary>
		/// <param name="d"></param>
		/// <param name="e"></param>
		static void DecimalPlacesPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			// Runs when any type flag changes and redraws Text from the stored value of the type
			// that is now active. Turning IsU8Value on with no higher flag set shows U8Value,
			// whose default of 255 displays as "FF". Turning it off again falls back to I64 and
			// shows I64Value.
			NumericBoxHex numericUpDown = d as NumericBoxHex;
			// キャスト成功したら
			if (numericUpDown != null)
			{
				bool[] settings = { numericUpDown.IsI8Value, numericUpDown.IsU8Value, numericUpDown.IsI16Value, numericUpDown.IsU16Value, numericUpDown.IsI32Value, numericUpDown.IsU32Value, numericUpDown.IsI64Value, numericUpDown.IsU64Value };
				var valueType = GetValueType(ref settings);

				switch (valueType)
				{
					case ValueType.I8:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.I8Value, valueType);
						break;

					case ValueType.U8:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.U8Value, valueType);
						break;

					case ValueType.I16:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.I16Value, valueType);
						break;

					case ValueType.U16:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.U16Value, valueType);
						break;

					case ValueType.I32:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.I32Value, valueType);
						break;

					case ValueType.U32:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.U32Value, valueType);
						break;

					case ValueType.I64:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.I64Value, valueType);
						break;

					case ValueType.U64:
					default:
						numericUpDown.Text = ConvertValueToHexText(numericUpDown.U64Value, valueType);
						break;
				}
			}
		}

		/// <summary>
		/// IsEnabledが変更されると実施する
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnIsEnabledChanged(object sender, DependencyPropertyChangedEventArgs e)
		{
			// Enabling or disabling the box commits its text through the same path as Enter, with
			// no focus arguments.
			TextValueInputed(null);
		}

#pragma warning restore 1591
	}
}
