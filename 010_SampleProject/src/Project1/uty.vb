Option Strict Off
Option Explicit On

Imports System.IO

Namespace Project1
''' <summary>
''' Small helpers shared by the whole program: paths under the program, data and document folders,
''' message boxes, logs, hex and text conversions of drive data, and look-ups in the definition tables.
''' </summary>
Module uty

#Region "Paths"

    ''' <summary>A path relative to the folder of the program.</summary>
    Public Function UTY_AppFullPath(ByVal RelPath As String) As String
        Return UTY_MakeFullPath(System.Windows.Forms.Application.StartupPath, RelPath)
    End Function

    ''' <summary>A path relative to the program's data folder (GLB_CopyAppDataPath).</summary>
    Public Function UTY_AppDataFullPath(ByVal RelPath As String) As String
        Return UTY_MakeFullPath(GLB_CopyAppDataPath, RelPath)
    End Function

    ''' <summary>A path relative to the data folder of the previous installation.</summary>
    Public Function UTY_OldDataFullPath(ByVal RelPath As String) As String
        Return UTY_MakeFullPath(GLB_OldAppDataPath, RelPath)
    End Function

    ''' <summary>A path relative to the program's folder under My Documents.</summary>
    Public Function UTY_MyDocuFullPath(ByVal RelPath As String) As String
        Return UTY_MakeFullPath(GLB_CopyMyDocuPath, RelPath)
    End Function

    Public Function UTY_MakeFullPath(ByVal Dir As String, ByVal FileName As String) As String
        If Dir = "" OrElse Dir.EndsWith("\") Then Return Dir & FileName
        Return Dir & "\" & FileName
    End Function

    Public Function UTY_CheckXlsExtension(ByVal FName As String) As Boolean
        Return UCase(Path.GetExtension(FName)) = ".XLS"
    End Function

    ''' <summary>A definition file given as .XLS that is not there is looked for as .CSV.</summary>
    Public Function UTY_PathCheckDefx(ByVal FName As String) As String
        If UTY_CheckXlsExtension(FName) AndAlso Not File.Exists(FName) Then Return Path.ChangeExtension(FName, ".CSV")
        Return FName
    End Function

    ''' <summary>The version part of a model's file name: "_" and the CPU's major and minor version.</summary>
    Public Function UTY_VerFName() As String
        Return "_" & Format(GLB_CpuVer(0).major, "00") & Format(GLB_CpuVer(0).minor, "00")
    End Function

    ''' <summary>True when the series holds a parameter file for the model.</summary>
    Public Function UTY_ExistKisyu(ByVal SeriesMei As String, ByVal KiSyuMei As String) As Boolean
        Return File.Exists(UTY_AppDataFullPath("ini\def\" & SeriesMei & "\" & KiSyuMei & ".prm5"))
    End Function

#End Region

#Region "Messages and state"

    ''' <summary>True when a form of that name is open.</summary>
    Public Function UTY_IsLoad(ByVal FormName As String) As Boolean
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If String.Compare(f.Name, FormName, True) = 0 OrElse String.Compare(f.GetType().Name, FormName, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>After On Error Resume Next: shows Msg with the pending error and clears it. True when there was one.</summary>
    Public Function UTY_ErrBox(ByVal Msg As String) As Boolean
        If Err.Number = 0 Then Return False
        MsgBox(Msg & vbCrLf & Err.Description, MsgBoxStyle.Critical, rm.GetString("uty_uty_UTY_UTY_ErrBox_error").ToString)
        Err.Clear()
        Return True
    End Function

    ''' <summary>A Yes/No question; True for Yes.</summary>
    Public Function UTY_Sure(ByVal Msg As String, ByVal Title As String) As Boolean
        Return MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Title) = MsgBoxResult.Yes
    End Function

    ''' <summary>True, with a message, when the machine's memory is nearly used up.</summary>
    Public Function UTY_ResourceIsShort() As Boolean
        Dim ms As MEMORYSTATUS
        ms.dwLength = Runtime.InteropServices.Marshal.SizeOf(ms)
        GlobalMemoryStatus(ms)
        If ms.dwMemoryLoad < 95 Then Return False
        MsgBox(rm.GetString("uty_uty_UTY_ResourceIsShort_MenyAPP").ToString, MsgBoxStyle.Exclamation, rm.GetString("uty_uty_UTY_ResourceIsShort_Shortresources").ToString)
        Return True
    End Function

    Public Function UTY_ResourceIsShortForFileDialog() As Boolean
        Return UTY_ResourceIsShort()
    End Function

    ''' <summary>Selects all the text of a text box or up-down box, or none.</summary>
    Public Sub UTY_SelectText(ByVal Box As Object, ByVal SelAll As Boolean)
        Box.Select(0, If(SelAll, Len(Box.Text), 0))
    End Sub

    ''' <summary>Sets a control to the selection colours or back to the normal ones.</summary>
    Public Sub UTY_ChangeControlColor(ByVal Ctl As System.Windows.Forms.Control, ByVal Selected As Boolean)
        Ctl.BackColor = If(Selected, SystemColors.Highlight, SystemColors.Control)
        Ctl.ForeColor = If(Selected, SystemColors.HighlightText, SystemColors.ControlText)
    End Sub

    ''' <summary>Assigns only a changed value, so a property's change handling runs only when needed.</summary>
    Public Sub UTY_SetIfNotSame(ByRef Target As Boolean, ByVal Value As Boolean)
        If Target <> Value Then Target = Value
    End Sub

    ''' <summary>Shortens Text until it fits Width (pixels, given as text) in Font.</summary>
    Public Function UTY_ResizeText(ByVal Text As String, ByVal Width As String, ByVal Font As Font, ByVal g As Graphics) As String
        Dim w As Single = CSng(Val(Width))
        Do While Text.Length > 0 AndAlso g.MeasureString(Text, Font).Width > w
            Text = Text.Substring(0, Text.Length - 1)
        Loop
        Return Text
    End Function

#End Region

#Region "Logs"

    ''' <summary>Appends a time-stamped line to Log.txt in the data folder.</summary>
    Public Sub UTY_Log(ByVal Msg As String, Optional ByVal Kind As Short = 1)
        UTY_FilLog(Msg, "Log.txt")
    End Sub

    Public Sub UTY_WrLog(ByVal Msg As String, Optional ByVal Kind As Short = 1)
        UTY_Log(Msg, Kind)
    End Sub

    Public Sub UTY_FilLog(ByVal Msg As String, ByVal FileName As String)
        Try
            File.AppendAllText(UTY_AppDataFullPath(FileName), Now.ToString("yyyy/MM/dd HH:mm:ss.fff ") & Msg & vbCrLf)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>Logs one command block in hex while the debug command log is on.</summary>
    Public Sub UTY_CmdLog(ByVal Head As String, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByVal Buf() As Byte, ByVal Size As Short)
        If FrmSysCon.ChkComLog.CheckState <> CheckState.Checked Then Exit Sub
        Dim sb As New System.Text.StringBuilder(Head & UTY_Hex2(Size) & " " & UTY_Hex2(Axis) & " " & UTY_Hex2(mode * 16 + cmd) & " :")
        For i As Integer = 0 To Size - 1
            sb.Append(" " & UTY_Hex2(Buf(i)))
        Next
        UTY_Log(sb.ToString, 1)
    End Sub

#End Region

#Region "Numbers and text"

    Public Function UTY_Hex2(ByVal Value As Long) As String
        Return Right("00" & Hex(Value), 2)
    End Function

    Public Function UTY_0xHex2(ByVal Value As Long) As String
        Return "0x" & UTY_Hex2(Value)
    End Function

    Public Function UTY_0xHex4(ByVal Value As Long) As String
        Return "0x" & Right("0000" & Hex(Value), 4)
    End Function

    Public Function UTY_Log10(ByVal Value As Double) As Double
        Return Math.Log10(Value)
    End Function

    ''' <summary>A colour given as a Windows RGB value (&amp;HBBGGRR).</summary>
    Public Function UTY_IntToColor(ByVal Col As Integer) As Color
        Return Color.FromArgb(Col And &HFF, (Col >> 8) And &HFF, (Col >> 16) And &HFF)
    End Function

    Public Function UTY_LimLng(ByVal Value As Object) As Integer
        Return CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, Val(Value))))
    End Function

    Public Function UTY_LimInt(ByVal Value As Object) As Short
        Return CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, Val(Value))))
    End Function

    Public Function UTY_LimShort(ByVal Value As Object) As Short
        Return UTY_LimInt(Value)
    End Function

    ''' <summary>Value rounded to a whole number and kept within Min..Max.</summary>
    Public Function fRound(ByVal Value As Double, ByVal Min As Double, ByVal Max As Double) As Double
        Return Math.Max(Min, Math.Min(Max, Math.Round(Value)))
    End Function

    ''' <summary>Text read as a number in Radix (2, 16, else 10) of the type of row Index of GLB_GP_Para; text that is no number gives 0 and is put in EditBuf.</summary>
    Public Function StrToInt(ByVal Text As String, ByVal Index As Integer, ByVal Radix As Integer, ByRef EditBuf As String) As Long
        Text = Trim(Text).TrimEnd("h"c, "H"c, "b"c, "B"c)
        Try
            Return If(Radix = 2 OrElse Radix = 16, Signed(Convert.ToInt64(Text, Radix), Index), CLng(Text))
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            EditBuf = Text
            Return 0
        End Try
    End Function

    ''' <summary>The bit pattern of the object type of row Index of GLB_GP_Para ("I32": 32 bits); a type with no width keeps 64.</summary>
    Private Function TypeMask(ByVal Index As Integer) As Long
        Dim Bits As Integer = CInt(Val(Mid(GLB_GP_Para(Index).Type, 2)))
        Return If(Bits > 0 AndAlso Bits < 64, (1L << Bits) - 1, -1L)
    End Function

    ''' <summary>A value shown in decimal, hex ("h") or binary ("b") read back as a number of the type of row Index.</summary>
    Private Function ParseValue(ByVal Text As String, ByVal Index As Integer) As Long
        Dim Value As Long
        Text = Trim(Text)
        If Text.EndsWith("h", StringComparison.OrdinalIgnoreCase) Then
            Value = Convert.ToInt64(Text.TrimEnd("h"c, "H"c), 16)
        ElseIf Text.EndsWith("b", StringComparison.OrdinalIgnoreCase) Then
            Value = Convert.ToInt64(Text.TrimEnd("b"c, "B"c), 2)
        Else
            Return CLng(Val(Text))
        End If
        Return Signed(Value, Index)
    End Function

    ''' <summary>A bit pattern (hex or binary text) as a number of the type of row Index: a signed type (I..) takes its top bit as the sign.</summary>
    Private Function Signed(ByVal Value As Long, ByVal Index As Integer) As Long
        If Left(GLB_GP_Para(Index).Type, 1) = "I" AndAlso (Value And Not (TypeMask(Index) >> 1)) <> 0 Then Return Value Or Not TypeMask(Index)
        Return Value
    End Function

    ''' <summary>Object value Text (row Index of GLB_GP_Para) shown in decimal.</summary>
    Public Function UTY_ExchgDec(ByVal Text As String, ByVal Index As Integer) As String
        Return CStr(ParseValue(Text, Index))
    End Function

    ''' <summary>Object value Text shown in hex, as wide as its type, with the suffix "h" when Suffix.</summary>
    Public Function UTY_ExchgHex(ByVal Text As String, ByVal Index As Integer, Optional ByVal Suffix As Boolean = False) As String
        Return Hex(ParseValue(Text, Index) And TypeMask(Index)) & If(Suffix, "h", "")
    End Function

    ''' <summary>Object value Text shown in binary, as wide as its type, with the suffix "b" when Suffix.</summary>
    Public Function UTY_ExchgBit(ByVal Text As String, ByVal Index As Integer, Optional ByVal Suffix As Boolean = False) As String
        Return Convert.ToString(ParseValue(Text, Index) And TypeMask(Index), 2) & If(Suffix, "b", "")
    End Function

    ''' <summary>The text that the drive pads with "*": the padding removed.</summary>
    Public Function UTY_AstToNul(ByVal Text As String) As String
        Return Replace(Text, "*", "")
    End Function

    ''' <summary>The drive's "*" padding turned into "_".</summary>
    Public Function UTY_AstToUds(ByVal Text As String) As String
        Return Replace(Text, "*", "_")
    End Function

    ''' <summary>Commas and double quotes taken out, so the text fits one CSV field.</summary>
    Public Function UTY_CutCommaQuot(ByVal Text As String) As String
        Return Replace(Replace(Text, ",", ""), """", "")
    End Function

    ''' <summary>Len bytes of Buf from Off as text, up to the first zero byte.</summary>
    Public Function UTY_BufToStr(ByVal Buf() As Byte, ByVal Off As Integer, ByVal Len As Integer) As String
        Dim s As String = System.Text.Encoding.Default.GetString(Buf, Off, Len)
        Dim z As Integer = s.IndexOf(ChrW(0))
        Return If(z < 0, s, s.Substring(0, z))
    End Function

    ''' <summary>Len bytes of Buf from Off as text, zero bytes shown as spaces.</summary>
    Public Function UTY_BufToStrEx(ByVal Buf() As Byte, ByVal Off As Integer, ByVal Len As Integer) As String
        Return System.Text.Encoding.Default.GetString(Buf, Off, Len).Replace(ChrW(0), " "c)
    End Function

    ''' <summary>True when the definition package (GLB_PackageRev) is version Ver or newer.</summary>
    Public Function UTY_DEFVersionCheck(ByVal Ver As String) As Boolean
        Return Val(GLB_PackageRev) >= Val(Ver)
    End Function

#End Region

#Region "Definition tables"

    ''' <summary>The encoder of the definition table with that id; an empty one when none has it.</summary>
    Public Function UTY_SearchEncoder(ByVal Id As Integer) As TypeDefEncoder
        For Each e As TypeDefEncoder In GLB_DefEncTbl
            If e.Enabled AndAlso e.id = Id Then Return e
        Next
        Return New TypeDefEncoder With {.Name = ""}
    End Function

    ''' <summary>The external scale of the definition table with that id; an empty one when none has it.</summary>
    Public Function UTY_SearchScale(ByVal Id As Integer) As TypeDefExternal
        For Each e As TypeDefExternal In GLB_DefExSc
            If e.Enabled AndAlso e.Id = Id Then Return e
        Next
        Dim none As New TypeDefExternal
        none.Initialize()
        Return none
    End Function

    ''' <summary>The name of a drive model number (GLB_Model).</summary>
    Public Function UTY_ModelName(ByVal Model As Integer) As String
        Return "MODEL" & Model
    End Function

#End Region

    ''' <summary>
    ''' Lets a grid's combo cells bound to a Value/Display table edit under Mono. Called once the cells
    ''' are built, before editing is switched on. On Windows the handlers leave the values as they are; the
    ''' DataError handler also keeps the grid's own error box from showing.
    ''' </summary>
    Public Sub UTY_BoundComboCells(ByVal grid As DataGridView, ByVal context As BindingContext)
        grid.BindingContext = context ' Mono: a binding context made when a combo cell starts editing ends that edit
        AddHandler grid.EditingControlShowing, Sub(s, ev) If TypeOf ev.Control Is ComboBox Then CType(ev.Control, ComboBox).SelectedValue = grid.CurrentCell.Value ' Mono selects no item of a bound list: the cell's value
        AddHandler grid.DataError, Sub(s, ev) If TypeOf grid.EditingControl Is ComboBox Then grid.CurrentCell.Value = CType(grid.EditingControl, ComboBox).SelectedValue ' Mono parses the combo's text as the value: the chosen item's value commits
        AddHandler grid.CellFormatting, Sub(s, ev) If TypeOf ev.Value Is Integer AndAlso TypeOf grid(ev.ColumnIndex, ev.RowIndex) Is DataGridViewComboBoxCell Then ev.Value = CType(grid(ev.ColumnIndex, ev.RowIndex), DataGridViewComboBoxCell).DataSource.Select("Value = " & ev.Value)(0)("Display") ' Mono paints the value, not its item's text
    End Sub
End Module
End Namespace
