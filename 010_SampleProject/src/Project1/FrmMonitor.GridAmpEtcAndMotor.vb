' Reads monitored amplifier values from the global tables in Glb0 into per-grid arrays, then
' writes those arrays into three DataGridViews: encoder/DO values, error and warning codes, and
' motor values. For the error/warning and motor grids, GetGridAmpEtcData and GetGridMotorData set
' up layout and row count, call the matching *DataObject function to fill GridDataEtc or
' GridDataMoTor, then the *DataSet function to copy the array into the cells. The encoder/DO grid
' has only the Object/Set pair here, so its row count must be prepared elsewhere. LoadFlg and
' fDispExtMonitor are shared form state that decides whether layout is reset and whether
' extended-monitor entries are appended after the standard ones. Each step returns False when it
' catches an exception rather than propagating it.
Option Strict Off
Option Explicit On

Imports PANATERM.Forms.Driver.Monitor

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "Field"
    ''' <summary>
    ''' Number of body rows that fit the error/warning grid's height, worked out when LoadFlg is
    ''' False; being a field, it keeps that value for later calls made while LoadFlg is True.
    ''' </summary>
    Dim ch As Integer
    ''' <summary>
    ''' Body-row count for the motor grid, also reused as the row index 0; GetGridMotorData resets
    ''' it to 0 before comparing it with the array length.
    ''' </summary>
    Dim ci As Integer
#End Region

#Region "Const"
#End Region

#Region "構造体"
    '増幅器データ

#End Region

#Region "Motor情報取得処理"
    ''' <summary>
    '''     [ 処理概要 ]セルのデータからオブジェクトのデータへコピーを行う
    '''     [ 説明 ]
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    '''     2007/08/20  DO信号対応
    ''' </history>
    Private Function GetGridAmpDODataObject() As Boolean

        ' 定義
        Dim ret As Boolean = False

        Try
            ' エンコーダ
            Dim i As Integer
            Dim Num As Integer
            ' Clamping to 0 keeps at least one element even when m_EnkodaCount is 0, so
            ' GridDataEnkoda(0) always exists and is blanked below.
            Num = m_EnkodaCount - 1
            If Num < 0 Then Num = 0
            ReDim GridDataEnkoda(Num)
            With GridDataEnkoda(0)
                .Code = ""
                .Name = ""
                .Value = 0
                .Unit = ""
            End With
            ' A negative sNo means no amplifier variable is selected for that slot, so the entry
            ' stays blank (empty text, value 0) instead of failing.
            For i = 0 To m_EnkodaCount - 1
                '設定値を取得
                Dim sNo As Integer = Glb0.GLB_GetScaleSelectionHensuNo(m_EnkodaKey, i)
                With GridDataEnkoda(i)
                    .Code = ""
                    .Name = ""
                    .Value = 0
                    .Unit = ""
                    If 0 <= sNo Then
                        .Name = Glb0.GLB_Amplifier(sNo).Name
                        ' The displayed value is the scaled one from GetAmpliferScalingValue, not
                        ' the raw Glb0.GLB_Amplifier value.
                        .Value = GetAmpliferScalingValue(sNo)
                        .Unit = Glb0.GLB_Amplifier(sNo).Unit
                    End If
                End With
            Next i

            ' 拡張エンコーダ
            If fDispExtMonitor Then
                Num = m_EnkodaCount + m_ExtEnkodaCount - 1
                If Num < 0 Then Num = 0
                ' Preserve keeps the standard entries at the front; extended entries take indexes
                ' m_EnkodaCount onward. With 3 standard and 2 extended, indexes 0 to 2 are
                ' standard and 3 to 4 map to extended positions 0 and 1.
                ReDim Preserve GridDataEnkoda(Num)

                For i = m_EnkodaCount To m_EnkodaCount + m_ExtEnkodaCount - 1
                    '設定値を取得
                    Dim sNo As Integer = Glb0.GLB_GetExtScaleSelectionHensuNo(m_EnkodaKey, i - m_EnkodaCount)
                    With GridDataEnkoda(i)
                        .Code = ""
                        .Name = ""
                        .Value = 0
                        .Unit = ""
                        If 0 <= sNo Then
                            .Name = Glb0.GLB_ExtAmplifier(sNo).Name
                            .Value = GetExtAmpliferScalingValue(sNo)
                            .Unit = Glb0.GLB_ExtAmplifier(sNo).Unit
                        End If
                    End With
                Next i
            End If
            ' Reached only if every entry was filled; on an exception the array may be left partly
            ' filled and False is returned.
            ret = True
        Catch ex As System.Exception
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    '''     [ 処理概要 ]内部データから表示への反映
    '''     [ 説明 ]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetGridAmpDODataSet() As Boolean
        ' 定義
        Dim ret As Boolean = False

        Try
            ' エンコーダ
            Dim i As Integer
            ' dvgVoltageDO must already have at least as many rows as entries; a missing row
            ' throws, leaving earlier rows written and returning False.
            For i = 0 To m_EnkodaCount - 1
                With dvgVoltageDO.Rows(i)
                    .Cells("dvgCOCountDO").Value = GridDataEnkoda(i).Name
                    ' The numeric value is turned into text for the cell with CStr.
                    .Cells("dvgCOValueDO").Value = CStr(GridDataEnkoda(i).Value)
                    .Cells("dvgCOUnitDO").Value = GridDataEnkoda(i).Unit
                End With
            Next i
            ' 拡張エンコーダ
            If fDispExtMonitor Then
                For i = m_EnkodaCount To m_EnkodaCount + m_ExtEnkodaCount - 1
                    With dvgVoltageDO.Rows(i)
                        .Cells("dvgCOCountDO").Value = GridDataEnkoda(i).Name
                        .Cells("dvgCOValueDO").Value = CStr(GridDataEnkoda(i).Value)
                        .Cells("dvgCOUnitDO").Value = GridDataEnkoda(i).Unit
                    End With
                Next i
            End If
            ret = True
        Catch ex As System.Exception
            ret = False
        End Try

        Return ret
    End Function
#End Region

#Region "増幅器信号[ETC]取得処理"
    ''' <summary>
    '''     [ 処理概要 ]データグリッドの表示の初期化、及び表示する行の取得(Warning,Error)
    '''     [ 説明 ]
    ''' </summary>
    ''' <param name="p_SyoriFlg">
    '''                           True  = データのオブジェクトからセルへコピーを行う
    '''                           False = 入力信号のみの取得
    ''' </param>
    ''' <remarks></remarks>
    Private Function GetGridAmpEtcData(ByVal p_SyoriFlg As Boolean) As Boolean
        ' 定義
        Dim ret As Boolean
        Dim CurrentRow As Integer

        ' 一覧への初期メッセージ(”””,''',0 ,”””)出力
        If LoadFlg = False Then
            With dvgVoltageEtc
                ' Height allows 20 pixels for each item plus one more row, plus m_MaxPointCount.
                ' With m_EtcCount = 2 and m_MaxPointCount = 5 this gives 65.
                .Height = (20 * (m_EtcCount + 1)) + (m_MaxPointCount)
                .Enabled = False
                ' A single row is created so row 0 exists before its cells are cleared to
                ' placeholders.
                .RowCount = 1
                CurrentRow = 0
                .Rows(CurrentRow).Cells("dvgCOCountETC").Value = ""
                .Rows(CurrentRow).Cells("dvgCOValueETC").Value = ""
                .Rows(CurrentRow).Cells("dvgCOUnitETC").Value = ""
                ' Integer division gives the whole 20-pixel rows that fit; one is taken off when
                ' more than one fits. With height 65, ch becomes 3 and then 2.
                ch = .Height \ 20
                If ch > 1 Then
                    ch = ch - 1
                End If
                If ch > 0 Then
                    .RowCount = ch
                    ' Runs only when at least one row was fitted, so Rows(0) exists.
                    .Rows(0).Selected = True
                End If
            End With
        End If

        ' データ取得？
        If p_SyoriFlg Then
            ' ret carries the Object step's result, so an early return below still reports whether
            ' filling the array succeeded.
            ret = GetGridAmpEtcDataObject()

            CurrentRow = 0
            ' Entry 0 is entirely blank when m_EtcCount is 0 or no variable is selected for it;
            ' the function then returns early, and the grid keeps its disabled placeholder rows if
            ' LoadFlg was False.
            With GridDataEtc(CurrentRow)
                If .Code = "" And _
                   .Name = "" And _
                   .Value = 0 And _
                   .Unit = "" Then
                    Return ret
                End If
            End With

            If LoadFlg = False Then
                Dim Width As Integer
                With dvgVoltageEtc
                    .Enabled = True
                    '初期設定
                    Width = 0
                    '行数の決定
                    If (ch > GridDataEtc.Length) OrElse _
                        (ch < GridDataEtc.Length) Then
                        ' The row count is changed only when it differs from the array length, so
                        ' afterwards there is one row for each GridDataEtc entry, which
                        ' GetGridAmpEtcDataSet relies on.
                        .RowCount = GridDataEtc.Length
                    End If
                    '行・列ヘッダー、セル色の設定
                    .ColumnHeadersHeight = 20
                    ' The form's second header and cell styles are applied only when the layout is
                    ' reset; the common header style is applied again after this branch either
                    ' way.
                    .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle2
                    .DefaultCellStyle = m_DefaultCellStyle2
                End With

                With dvgCOCountETC
                    ' Header text comes from resource strings through rm.
                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_ETC_CountHeader").ToString
                    '列幅の設定
                    .MinimumWidth = 5
                    .Width = 75
                    '文字の位置設定
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ' Only visible columns add to the total grid width.
                    If .Visible = True Then
                        Width = Width + .Width
                    End If
                End With
                With dvgCOValueETC
                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_ETC_ValueHeader").ToString
                    '列幅の設定
                    .MinimumWidth = 5
                    .Width = 50
                    '文字の位置設定
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If .Visible = True Then
                        Width = Width + .Width
                    End If
                End With
                With dvgCOUnitETC
                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_ETC_UnitHeader").ToString
                    '列幅の設定
                    .MinimumWidth = 5
                    .Width = 143
                    '文字の位置設定
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If .Visible = True Then
                        Width = Width + .Width
                    End If
                End With
                ' The grid width is the visible column widths plus 22. With all three columns
                ' visible this is 75 + 50 + 143 + 22 = 290.
                Me.dvgVoltageEtc.Width = Width + 22
            Else
                With dvgVoltageEtc
                    '行数の決定
                    If (ch > GridDataEtc.Length) OrElse _
                        (ch < GridDataEtc.Length) Then
                        ' With LoadFlg True only the row count is reconciled; column headers and
                        ' widths stay as an earlier call left them.
                        .RowCount = GridDataEtc.Length
                    End If
                End With
            End If
            ''行・列ヘッダー色の設定
            dvgVoltageEtc.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

            ' This replaces ret, so a True from the Object step can still end as False if writing
            ' the cells fails.
            ret = GetGridAmpEtcDataSet()
        End If

        Return ret
    End Function

    ''' <summary>
    '''     [ 処理概要 ]セルのデータからオブジェクトのデータへコピーを行う
    '''     [ 説明 ]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetGridAmpEtcDataObject() As Boolean
        Dim ret As Boolean = False
        Try
            ' Clamped like the encoder array, so GridDataEtc(0) always exists for the blank check
            ' in GetGridAmpEtcData.
            Dim Num As Integer = m_EtcCount - 1
            If Num < 0 Then Num = 0
            ReDim GridDataEtc(Num)
            With GridDataEtc(0)
                .Code = ""
                .Name = ""
                .Value = 0
                .Unit = ""
            End With
            For i As Integer = 0 To m_EtcCount - 1
                '設定値を取得
                Dim sNo As Integer = Glb0.GLB_GetScaleSelectionHensuNo(m_EtcKey, i)
                With GridDataEtc(i)
                    .Code = ""
                    .Name = ""
                    .Value = 0
                    .Unit = ""
                    If 0 <= sNo Then
                        .Name = Glb0.GLB_Amplifier(sNo).Name
                        ' Unlike the encoder and motor entries, the raw value is stored without
                        ' scaling, because it is decoded as a code below.
                        .Value = Glb0.GLB_Amplifier(sNo).Value
                        ' Entry 0 is read as an error code and every later entry as a warning
                        ' code; the Unit field holds the matching message text.
                        If i = 0 Then
                            .Unit = GetErrorMessage(CType(Glb0.GLB_Amplifier(sNo).Value, Integer))
                        Else
                            .Unit = GetWarningMessage(CType(Glb0.GLB_Amplifier(sNo).Value, Integer))
                        End If
                    End If
                End With
            Next i

            ret = True
        Catch ex As System.Exception
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    '''     [ 処理概要 ]内部データから表示への反映
    '''     [ 説明 ]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetGridAmpEtcDataSet() As Boolean
        ' 定義
        Dim ret As Boolean = False

        Try
            ' Loops over m_EtcCount entries, not the array length; with a count of 0 nothing is
            ' written.
            For i As Integer = 0 To m_EtcCount - 1
                With dvgVoltageEtc.Rows(i)
                    .Cells("dvgCOCountETC").Value = GridDataEtc(i).Name
                    If i = 0 Then
                        ' Entry 0's value splits into a main number (bits 8 to 15) and a sub
                        ' number (bits 0 to 7).
                        Dim Para1, Para2 As Integer
                        '上位バイト値（Main Number）
                        Para1 = CType((((CType(GridDataEtc(i).Value, Int64)) And &HFF00) >> 8), Int32)
                        '下位バイト値（Sub Number）
                        Para2 = CType(((CType(GridDataEtc(i).Value, Int64)) And &HFF), Int32)
                        ' Str puts a leading space before a non-negative number and CStr does not.
                        ' A value of &H0A03 (2563) shows as " 10.3".
                        .Cells("dvgCOValueETC").Value = Str(Para1) & "." & CStr(Para2)
                    Else
                        ' Warning entries show their code in the form uty.UTY_Hex2 returns.
                        .Cells("dvgCOValueETC").Value = uty.UTY_Hex2(CType(GridDataEtc(i).Value, Int32))
                    End If
                    .Cells("dvgCOUnitETC").Value = GridDataEtc(i).Unit
                End With
            Next i
            ret = True
        Catch ex As System.Exception
            ret = False
        End Try

        Return ret
    End Function
#End Region

#Region "Motor情報取得処理"
    ''' <summary>
    '''     [ 処理概要 ]データグリッドの表示の初期化、及び表示する行の取得
    '''     [ 説明 ]
    ''' </summary>
    ''' <param name="p_SyoriFlg">
    '''                           True  = データのオブジェクトからセルへコピーを行う
    '''                           False = 入力信号のみの取得
    ''' </param>
    ''' <remarks></remarks>
    Private Function GetGridMotorData(ByVal p_SyoriFlg As Boolean) As Boolean

        ' 定義
        Dim ret As Boolean

        ' 一覧への初期メッセージ(”””,''',0 ,”””)出力
        If LoadFlg = False Then
            With dvgMotor
                ' The motor grid uses the fixed height m_MotorHeight instead of one worked out
                ' from the item count.
                .Height = m_MotorHeight
                .Enabled = False
                .RowCount = 1
                ci = 0
                .Rows(ci).Cells("dvgCMStem").Value = ""
                .Rows(ci).Cells("dvgCMValue").Value = ""
                .Rows(ci).Cells("dvgCMUnit").Value = ""
                ' The same fit rule as the error/warning grid. A height of 100 gives 5 rows and
                ' then 4 body rows.
                ci = .Height \ 20
                If ci > 1 Then
                    ci = ci - 1
                End If
                If ci > 0 Then
                    .RowCount = ci
                    .Rows(0).Selected = True
                End If
            End With
        End If

        ' データ取得？
        If p_SyoriFlg Then

            ret = GetGridMotorDataObject()

            ' From here ci is used as index 0, which replaces the fitted row count found above.
            ci = 0
            With GridDataMoTor(ci)
                If .Code = "" And _
                   .Name = "" And _
                   .Value = 0 And _
                   .Unit = "" Then
                    Return ret
                End If
            End With

            If LoadFlg = False Then
                Dim Width As Integer
                With dvgMotor
                    .Enabled = True
                    '初期設定
                    Width = 0
                    '行数の決定
                    If (ci > GridDataMoTor.Length) OrElse _
                       (ci < GridDataMoTor.Length) Then
                        ' Because ci was just set to 0 and the array has at least one element,
                        ' this condition always holds, so RowCount is set to GridDataMoTor.Length.
                        ' That length includes extended entries when fDispExtMonitor is True.
                        .RowCount = GridDataMoTor.Length
                    End If
                    '行・列ヘッダー、セル色の設定
                    .ColumnHeadersHeight = 20
                    .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle2
                    .DefaultCellStyle = m_DefaultCellStyle2
                End With

                With dvgCMStem
                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_Motor_StemHeader").ToString
                    .MinimumWidth = 5
                    ' The value column is right-aligned and the unit column centered, unlike the
                    ' left-aligned error/warning grid.
                    .Width = 135
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    If .Visible = True Then
                        Width = Width + .Width   '列幅の設定
                    End If
                End With
                With dvgCMValue
                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_Motor_ValueHeader").ToString
                    .MinimumWidth = 5
                    .Width = 75
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If .Visible = True Then
                        Width = Width + .Width   '列幅の設定
                    End If
                End With

                With dvgCMUnit
                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_Motor_UnitHeader").ToString
                    .MinimumWidth = 5
                    .Width = 50
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If .Visible = True Then
                        Width = Width + .Width   '列幅の設定
                    End If
                End With
                ' The width is the sum of visible columns plus 22. With all visible this is 135 +
                ' 75 + 50 + 22 = 282.
                Me.dvgMotor.Width = Width + 22
            Else
                With dvgMotor
                    '行数の決定
                    If (ci > GridDataMoTor.Length) OrElse _
                       (ci < GridDataMoTor.Length) Then
                        .RowCount = GridDataMoTor.Length
                    End If
                End With
            End If
            '行・列ヘッダー色の設定
            dvgMotor.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

            ret = GetGridMotorDataSet()
        End If

        Return ret
    End Function

    ''' <summary>
    '''     [ 処理概要 ]セルのデータからオブジェクトのデータへコピーを行う
    '''     [ 説明 ]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetGridMotorDataObject() As Boolean
        Dim ret As Boolean = False
        Try
            ' At least one element is kept, so GridDataMoTor(0) is always there for the blank
            ' check in GetGridMotorData.
            Dim Num As Integer = m_MoTorCount - 1
            If Num < 0 Then Num = 0
            ReDim GridDataMoTor(Num)
            With GridDataMoTor(0)
                .Code = ""
                .Name = ""
                .Value = 0
                .Unit = ""
            End With
            For i As Integer = 0 To m_MoTorCount - 1
                '設定値を取得
                Dim sNo As Integer = Glb0.GLB_GetScaleSelectionHensuNo(m_MoTorKey, i)
                With GridDataMoTor(i)
                    .Code = ""
                    .Name = ""
                    .Value = 0
                    .Unit = ""
                    If 0 <= sNo Then
                        .Name = Glb0.GLB_Amplifier(sNo).Name
                        ' The motor value is the scaled value, as for the encoder entries.
                        .Value = GetAmpliferScalingValue(sNo)
                        .Unit = Glb0.GLB_Amplifier(sNo).Unit
                    End If
                End With

            Next i

            ' 拡張エンコーダ
            If fDispExtMonitor Then
                Num = m_MoTorCount + m_ExtMoTorCount - 1
                If Num < 0 Then Num = 0
                ' Extended motor entries follow the standard ones, filled from GLB_ExtAmplifier at
                ' position i - m_MoTorCount.
                ReDim Preserve GridDataMoTor(Num)

                For i As Integer = m_MoTorCount To m_MoTorCount + m_ExtMoTorCount - 1
                    '設定値を取得
                    Dim sNo As Integer = Glb0.GLB_GetExtScaleSelectionHensuNo(m_MoTorKey, i - m_MoTorCount)
                    With GridDataMoTor(i)
                        .Code = ""
                        .Name = ""
                        .Value = 0
                        .Unit = ""
                        If 0 <= sNo Then
                            .Name = Glb0.GLB_ExtAmplifier(sNo).Name
                            .Value = GetExtAmpliferScalingValue(sNo)
                            .Unit = Glb0.GLB_ExtAmplifier(sNo).Unit
                        End If
                    End With
                Next i
            End If
            ret = True
        Catch ex As System.Exception
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    '''     [ 処理概要 ]内部データから表示への反映
    '''     [ 説明 ]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetGridMotorDataSet() As Boolean
        ' 定義
        Dim ret As Boolean = False

        Try
            ' エンコーダ
            Dim i As Integer
            ' These rows exist only if GetGridMotorData already set RowCount to the full array
            ' length; otherwise the row access throws and False is returned.
            For i = 0 To m_MoTorCount - 1
                With dvgMotor.Rows(i)
                    .Cells("dvgCMStem").Value = GridDataMoTor(i).Name
                    .Cells("dvgCMValue").Value = CStr(GridDataMoTor(i).Value)
                    .Cells("dvgCMUnit").Value = GridDataMoTor(i).Unit
                End With
            Next i
            ' 拡張エンコーダ
            If fDispExtMonitor Then
                For i = m_MoTorCount To m_MoTorCount + m_ExtMoTorCount - 1
                    With dvgMotor.Rows(i)
                        .Cells("dvgCMStem").Value = GridDataMoTor(i).Name
                        .Cells("dvgCMValue").Value = CStr(GridDataMoTor(i).Value)
                        .Cells("dvgCMUnit").Value = GridDataMoTor(i).Unit
                    End With
                Next i
            End If
            ret = True
        Catch ex As System.Exception
            ret = False
        End Try

        Return ret
    End Function

#End Region

#Region "部分文字の取得"
    ''' <summary>
    '''     Set値（１〜２２等）からヘクサ値とマッチしたメッセージを返す関数
    ''' </summary>
    '''<param name="SetNo">設定の固有位置(1〜22).</param>
    '''<param name="No">設定の該当位</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    '''   2005/04/21    from version 2.06 VB4
    ''' </history>
    Private Function GetHighLowMessage(ByVal SetNo As Integer, ByVal No As Integer) As String
        ' The result stays empty for any SetNo other than 21 or 22, because Strhex is then never
        ' set.
        Dim Msg As String = ""
        Dim ErrMsg As String = ""
        Dim Strhex As String = ""
        ' Flg is passed by reference to the lookup. It stays True when the code is not in the
        ' table and is set False when it is found.
        Dim Flg As Boolean = True

        Select Case SetNo
            Case 21
                ' Code 21 is a warning shown in hex form; code 22 is an error shown in decimal,
                ' whose number packs main and sub values.
                Strhex = uty.UTY_Hex2(No)
                ErrMsg = GetWarningMessage(No, Flg)
            Case 22
                Strhex = CStr(No)
                ErrMsg = GetErrorMessage(No, Flg)
        End Select

        'メッセージ生成
        If Strhex <> "" Then
            ' A code of 0 shows only the normal-action text. An unknown code shows the number
            ' followed by the undefined text, and a known code shows the name with the number in
            ' brackets. For example, a known error 2563 gives "Name(2563)".
            If No = 0 Then
                Msg = ErrMsg
            ElseIf Flg = True Then
                Msg = Strhex & " " & ErrMsg
            Else
                Msg = ErrMsg & "(" & Strhex & ")"
            End If
        End If

        Return Msg

    End Function

    ''' <summary>
    '''     エラー番号からエラーメッセージを返す関数
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    '''   2008/02/22
    ''' </history>
    Private Function GetErrorMessage(ByVal No As Integer, Optional ByRef fUndefined As Boolean = True) As String
        Dim Message As String = ""

        If No <> 0 Then
            ' The undefined text is the default, kept when no table row matches.
            Message = rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_Undefined").ToString
            ' With an empty table Length - 1 is -1, so the loop does not run and the undefined
            ' text is returned.
            For j As Int16 = 0 To CType(GLB_ErrorExplanationSub.Length - 1, Int16)
                ' The main number is the high byte and the sub number the low byte. 2563 (&H0A03)
                ' looks for No = 10 and SubNo = 3.
                Dim MainNo As Integer = (No And &HFF00) >> 8
                Dim SubNo As Integer = (No And &HFF)
                If GLB_ErrorExplanationSub(j).No = MainNo And _
                   GLB_ErrorExplanationSub(j).SubNo = SubNo Then
                    ' The function only ever clears the flag, so the caller must start it as True
                    ' to tell matched codes from unknown ones.
                    fUndefined = False
                    Message = GLB_ErrorExplanationSub(j).Name
                    Exit For
                End If
            Next
        Else
            ' Zero means no error, so the normal-action text is returned and the flag is left as
            ' it was.
            Message = rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_NormalAction").ToString
        End If

        Return Message
    End Function

    ''' <summary>
    '''     警告信号からメッセージを返す関数
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    '''   2008/02/22
    ''' </history>
    Private Function GetWarningMessage(ByVal No As Integer, Optional ByRef fUndefined As Boolean = True) As String
        Dim Message As String = ""

        If No <> 0 Then
            Message = rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_Undefined").ToString
            For j As Int16 = 0 To CType(GLB_WarningExplanation.Length - 1, Int16)
                ' Warning codes are matched as whole numbers, unlike error codes, which are split
                ' into main and sub numbers.
                If GLB_WarningExplanation(j).No = No Then
                    fUndefined = False
                    Message = GLB_WarningExplanation(j).Name
                    Exit For
                End If
            Next
        Else
            ' A warning code of 0 gives the normal-action text, as for errors.
            Message = rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_NormalAction").ToString
        End If

        Return Message
    End Function

#End Region

#Region "Gridの大きさの為Height及びWidthの変更でなく、HeadCellの値を設定する"

#End Region

End Class
End Namespace
