' Fills the monitor form's analog-input pin grid, commandment value grid and DO grid from the
' global pin-assignment and amplifier tables. Each display routine first shapes an empty
' placeholder grid when LoadFlg is False. When asked to process, it has a builder fill a
' form-level array and checks slot 0 for real data. On the first pass it sizes and labels the
' columns, and a setter then copies the array into cells. The AI grid merges two arrays:
' GridDataAI gives one row per pin, and GridDataPinVoltage supplies values matched to those rows
' by pin number. Exceptions inside the builders and setters in this file are caught and reported
' only as a False result.
Option Explicit On

Imports Project1.Glb0
Imports Project1.GLB15

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "出力情報グリッドコントロールオブジェクト"
#End Region

#Region "表示グリッドオブジェクト"

#End Region

#Region "表示情報取得関数"

    ''' <summary>
    ''' Builds and refreshes the AI pin grid. Returns False when p_SyoriFlg is False. When
    ''' GridDataAI is Nothing or its first PinNo is negative, it returns whatever
    ''' GetGridAmpAIDataObject returned. Otherwise it always ends True, even if a builder or the
    ''' value setter failed.
    ''' </summary>
    Private Function GetGridAIData(ByVal p_SyoriFlg As Boolean) As Boolean

        Dim myErrorFlg As Boolean
        Dim I As Integer
        Dim J As Integer
        ' Static, so the placeholder row count worked out on a LoadFlg False call is kept for
        ' later calls.
        Static Point As Integer

        If LoadFlg = False Then

            With dvgInpDataAI
                ' Leaves room for one 20-pixel header plus one 20-pixel row per pin-voltage entry,
                ' with m_MaxPointCount pixels added on top.
                .Height = 20 * (m_PinVoltageCount + 1) + m_MaxPointCount

                .Enabled = False
                .RowCount = 1

                I = 0
                .Rows(I).Cells("dvgCIPinSignAI").Value = ""
                .Rows(I).Cells("dvgCIPinNoAI").Value = ""
                .Rows(I).Cells("dvgCIPinNameAI").Value = ""
                .Rows(I).Cells("dvgCIValueAI").Value = ""
                .Rows(I).Cells("dvgCIUnitAI").Value = ""

                ' Turns the height back into a placeholder row count, dropping one row for the
                ' header. Example: m_PinVoltageCount 3 and m_MaxPointCount 8 give a height of 88,
                ' 88 \ 20 = 4, minus 1 = 3 blank rows.
                Point = .Height \ 20
                If Point > 1 Then
                    Point = Point - 1
                End If

                ' A height below 20 gives 0 and leaves the single blank row set above.
                If Point > 0 Then
                    .RowCount = Point
                    .Rows(0).Selected = True
                End If
            End With
        End If

        ' Data is only fetched and shown when asked; with p_SyoriFlg False only the placeholder
        ' shaping above runs.
        If p_SyoriFlg = True Then

            ' Both arrays are rebuilt before any row is written. Only the second result survives
            ' in myErrorFlg, so a False from GetGridAIDataObject is not passed on; its effect
            ' shows only through the contents of GridDataAI.
            myErrorFlg = GetGridAIDataObject()
            myErrorFlg = GetGridAmpAIDataObject()

            I = 0
            ' Slot 0 stands for the whole array: a Nothing array or a negative first PinNo means
            ' no pins to show, and the placeholder grid stays disabled.
            If (GridDataAI IsNot Nothing) AndAlso (GridDataAI(I).PinNo >= 0) Then

                If (LoadFlg) = False Then

                    Dim DgvWidth As Integer = 0

                    With dvgInpDataAI
                        .Enabled = True
                        ' The row count follows the array length whenever it differs from the
                        ' placeholder count, so each GridDataAI entry gets exactly one row.
                        If GridDataAI.Length > Point OrElse GridDataAI.Length < Point Then .RowCount = GridDataAI.Length
                        .ColumnHeadersHeight = 20

                        ' These styles are set first, but the header style is replaced again after
                        ' the rows are filled.
                        .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle
                        .DefaultCellStyle = m_DefaultCellStyle

                    End With

                    ' Column layout is only set on the LoadFlg False pass; each visible column
                    ' adds its width to DgvWidth.
                    With dvgCIPinSignAI
                        '行見出しテキスト： 
                        .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_AI_PinSignHeader").ToString

                        '列の最小幅： 
                        .MinimumWidth = 5

                        '幅： 
                        .Width = 70

                        'セル内容のテキスト配置： 
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        ' Hidden columns add no width, so the grid is sized to fit only the
                        ' visible ones.
                        If .Visible = True Then DgvWidth = DgvWidth + .Width
                    End With
                    With dvgCIPinNoAI
                        '行見出しテキスト： 
                        .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_AI_PinNoHeader").ToString

                        '列の最小幅： 
                        .MinimumWidth = 5

                        '幅： 
                        .Width = 35

                        'セル内容のテキスト配置： 
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        If .Visible = True Then DgvWidth = DgvWidth + .Width
                    End With
                    With dvgCIPinNameAI
                        '行見出しテキスト： 
                        .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_AI_PinNameHeader").ToString

                        '列の最小幅： 
                        .MinimumWidth = 5

                        '幅： 
                        .Width = 164

                        'セル内容のテキスト配置： 
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                        If .Visible = True Then DgvWidth = DgvWidth + .Width
                    End With
                    With dvgCIValueAI
                        '行見出しテキスト： 
                        .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_AI_ValueHeader").ToString

                        '列の最小幅： 
                        .MinimumWidth = 5

                        '幅： 
                        .Width = 55

                        'セル内容のテキスト配置： 
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                        If .Visible = True Then DgvWidth = DgvWidth + .Width
                    End With
                    With dvgCIUnitAI
                        '行見出しテキスト： 
                        .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_AI_UnitHeader").ToString

                        '列の最小幅： 
                        .MinimumWidth = 5

                        '幅： 
                        .Width = 50

                        'セル内容のテキスト配置： 
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                        If .Visible = True Then DgvWidth = DgvWidth + .Width
                    End With

                    ' The grid width is the sum of visible column widths plus 22 pixels. With all
                    ' five columns visible that is 70+35+164+55+50 = 374, giving 396.
                    dvgInpDataAI.Width = DgvWidth + 22
                Else
                    With dvgInpDataAI
                        ' Later passes only resync the row count to the array, so a changed pin
                        ' list still maps one entry per row.
                        If .RowCount <> GridDataAI.Length Then .RowCount = GridDataAI.Length
                    End With
                End If

                ' Rows are written in GridDataAI order, which is the order of the source
                ' pin-assignment table; GetGridAmpAIDataSet walks the rows in this same order when
                ' matching values.
                For J = 0 To GridDataAI.Length - 1
                    With dvgInpDataAI.Rows(J)
                        ' Pin numbers are shown as at least two digits, e.g. 5 becomes "05";
                        ' GetGridAmpAIDataSet compares against this padded text.
                        .Cells("dvgCIPinNoAI").Value = CStr(GridDataAI(J).PinNo).PadLeft(2, "0"c)

                        ' g_Mode picks which sign and name set labels the pin: 0 Position, 1
                        ' Speed, 2 Toruku, any other value FullColse.
                        Select Case g_Mode
                            Case 0
                                .Cells("dvgCIPinSignAI").Value = GridDataAI(J).Position.CommunicationSign
                                .Cells("dvgCIPinNameAI").Value = GridDataAI(J).Position.CommunicationName
                            Case 1
                                .Cells("dvgCIPinSignAI").Value = GridDataAI(J).Speed.CommunicationSign
                                .Cells("dvgCIPinNameAI").Value = GridDataAI(J).Speed.CommunicationName
                            Case 2
                                .Cells("dvgCIPinSignAI").Value = GridDataAI(J).Toruku.CommunicationSign
                                .Cells("dvgCIPinNameAI").Value = GridDataAI(J).Toruku.CommunicationName
                            Case Else
                                .Cells("dvgCIPinSignAI").Value = GridDataAI(J).FullColse.CommunicationSign
                                .Cells("dvgCIPinNameAI").Value = GridDataAI(J).FullColse.CommunicationName
                        End Select

                        ' A sign of "-" hides the row instead of removing it. Row indexes
                        ' therefore stay aligned with GridDataAI, and the value pass still walks
                        ' the hidden rows.
                        If .Cells("dvgCIPinSignAI").Value = "-" Then
                            .Visible = False
                        Else
                            .Visible = True
                        End If

                    End With

                Next

                'ピン電圧軸
                dvgInpDataAI.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

                ' The header style is switched to ColumnHeaderDefaultCellStyle before values go
                ' in; GetGridAmpAIDataSet then fills the value and unit cells by pin number.
                myErrorFlg = GetGridAmpAIDataSet()

                ' Reached only when pins exist, and overrides the setter's result.
                myErrorFlg = True

            End If

        End If

        ' Stays False when p_SyoriFlg is False, since myErrorFlg is never assigned on that path.
        Return myErrorFlg

    End Function

    ''' <summary>
    ''' Copies the pin-assignment entries that belong to the AI grid into GridDataAI, using two
    ''' passes over the same table: one to count and one to copy. Returns False when no entry
    ''' qualifies, leaving GridDataAI as it was, or when any step throws.
    ''' </summary>
    Private Function GetGridAIDataObject() As Boolean

        Dim myErrorFlg As Boolean
        myErrorFlg = False

        Try
            ' Starts at -1 so the count pass ends on the highest index, which is what ReDim needs.
            ' Example: three matching entries, one with NoSetFlg True, leave PointCount at 1 and
            ' give a two-slot array.
            Dim PointCount As Integer = -1
            Dim I As Integer
            Dim ArrayMax As Integer
            Dim StrKind As String
            Dim IndexNo As Integer
            ArrayMax = 0

            ' The press table is used when GLB_SignalConvCount is above zero and fPressEnable is
            ' False. The copy pass below makes the same choice, and both must agree or the array
            ' size will not match the entries copied.
            If (GLB_SignalConvCount > 0) AndAlso (fPressEnable = False) Then
                '2017.12.08 信号変換使用時のピンアサイン確認不具合修正
                ArrayMax = GLB_PinAssign_Press.Length - 1
                ' Counts entries whose CommunicationKind contains m_InpCode3 anywhere and whose
                ' NoSetFlg is False.
                For I = 0 To ArrayMax
                    IndexNo = GLB_PinAssign_Press(I).CommunicationKind.IndexOf(m_InpCode3)
                    If IndexNo.ToString >= 0 Then
                        If GLB_PinAssign_Press(I).NoSetFlg = False Then PointCount = PointCount + 1
                    End If
                Next I
            Else
                ArrayMax = GLB_PinAssign.Length - 1
                For I = 0 To ArrayMax
                    IndexNo = GLB_PinAssign(I).CommunicationKind.IndexOf(m_InpCode3)
                    If IndexNo.ToString >= 0 Then
                        If GLB_PinAssign(I).NoSetFlg = False Then PointCount = PointCount + 1
                    End If
                Next I
            End If

            ' With no qualifying entry it leaves before resizing, so the result stays False.
            If PointCount < 0 Then Exit Try
            ReDim GridDataAI(PointCount)

            ' PointCount is reused as the next free slot for the copy pass.
            PointCount = 0
            GridDataAI(PointCount).Initialize()

            ' Same source selection and filter as the count pass, so the copies fill the slots
            ' exactly.
            If (GLB_SignalConvCount > 0) AndAlso (fPressEnable = False) Then
                '2017.12.08 信号変換使用時のピンアサイン確認不具合修正
                ArrayMax = GLB_PinAssign_Press.Length - 1
                For I = 0 To ArrayMax
                    StrKind = GLB_PinAssign_Press(I).CommunicationKind
                    IndexNo = StrKind.IndexOf(m_InpCode3)
                    If IndexNo.ToString >= 0 Then
                        ' Slot PointCount is cleared only for a kept entry, so a skipped last
                        ' entry does not reach past the array.
                        If GLB_PinAssign_Press(I).NoSetFlg = False Then
                            GridDataAI(PointCount).Initialize()
                            'ピン割付不要の内部信号は除外
                            With GridDataAI(PointCount)
                                ' All four sign and name sets are copied, so any g_Mode can be
                                ' shown from the same array.
                                .PinNo = GLB_PinAssign_Press(I).PinNo
                                .NoSetFlg = GLB_PinAssign_Press(I).NoSetFlg
                                .CommunicationKind = GLB_PinAssign_Press(I).CommunicationKind
                                .Irrever = GLB_PinAssign_Press(I).Irrever
                                .SetPinNo = GLB_PinAssign_Press(I).SetPinNo
                                .Point = GLB_PinAssign_Press(I).Point
                                .Position.CommunicationSign = GLB_PinAssign_Press(I).Position.CommunicationSign
                                .Position.CommunicationName = GLB_PinAssign_Press(I).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_PinAssign_Press(I).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_PinAssign_Press(I).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_PinAssign_Press(I).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_PinAssign_Press(I).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_PinAssign_Press(I).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_PinAssign_Press(I).FullColse.CommunicationName

                                PointCount = PointCount + 1
                            End With

                        End If
                    End If
                Next I
            Else
                ' Copy pass for the plain pin-assignment table, matching the branch above apart
                ' from the source.
                ArrayMax = GLB_PinAssign.Length - 1
                For I = 0 To ArrayMax
                    StrKind = GLB_PinAssign(I).CommunicationKind
                    IndexNo = StrKind.IndexOf(m_InpCode3)
                    If IndexNo.ToString >= 0 Then
                        If GLB_PinAssign(I).NoSetFlg = False Then
                            GridDataAI(PointCount).Initialize()
                            'ピン割付不要の内部信号は除外
                            With GridDataAI(PointCount)
                                .PinNo = GLB_PinAssign(I).PinNo
                                .NoSetFlg = GLB_PinAssign(I).NoSetFlg
                                .CommunicationKind = GLB_PinAssign(I).CommunicationKind
                                .Irrever = GLB_PinAssign(I).Irrever
                                .SetPinNo = GLB_PinAssign(I).SetPinNo
                                .Point = GLB_PinAssign(I).Point
                                .Position.CommunicationSign = GLB_PinAssign(I).Position.CommunicationSign
                                .Position.CommunicationName = GLB_PinAssign(I).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_PinAssign(I).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_PinAssign(I).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_PinAssign(I).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_PinAssign(I).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_PinAssign(I).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_PinAssign(I).FullColse.CommunicationName

                                PointCount = PointCount + 1
                            End With

                        End If
                    End If
                Next I
            End If


            myErrorFlg = True

        Catch ex As Exception
            ' Any exception, such as a slot index past the array, turns into a False result;
            ' GridDataAI may then be partly filled.
            myErrorFlg = False
        End Try

        Return myErrorFlg

    End Function

    ''' <summary>
    ''' Shapes and fills dvgVoltagePI from GridDataCommandment, following the same steps as the AI
    ''' grid. Returns False when p_SyoriFlg is False, the builder's result when slot 0 is blank, and
    ''' otherwise the result of GetGridAmpPIDataSet.
    ''' </summary>
    Private Function GetGridAmpPIData(ByVal p_SyoriFlg As Boolean) As Boolean

        Dim myErrorFlg As Boolean
        Dim I As Integer
        Dim J As Integer
        ' Static, so the Else branch below can still see the placeholder count from the last
        ' LoadFlg False call.
        Static Point As Integer

        If LoadFlg = False Then

            With dvgVoltagePI
                ' Allows one header row and one row per base commandment entry at 20 pixels each,
                ' plus 8 pixels; extended entries are not counted in this height. Example:
                ' m_CommandmentCount 4 gives 108, 108 \ 20 = 5, minus 1 = 4 placeholder rows.
                .Height = 20 * (m_CommandmentCount + 1) + 8

                .Enabled = False

                .RowCount = 1

                I = 0
                .Rows(I).Cells("dvgCICountPI").Value = ""
                .Rows(I).Cells("dvgCIValuePI").Value = ""
                .Rows(I).Cells("dvgCIUnitPI").Value = ""

                Point = .Height \ 20
                If Point > 1 Then
                    Point = Point - 1
                End If

                If Point > 0 Then
                    .RowCount = Point
                    .Rows(0).Selected = True
                End If

            End With
        End If

        If p_SyoriFlg = True Then

            myErrorFlg = GetGridAmpPIDataObject()

            I = 0
            With GridDataCommandment(I)
                ' Slot 0 counts as empty when Code, Name and Unit are blank and Value is zero. The
                ' builder never sets Code, so in practice this tests Name, Value and Unit. A blank
                ' first entry skips the whole grid even if later entries hold data.
                If (.Code = "" And .Name = "" And .Value = 0.0 And .Unit = "") = False Then

                    If (LoadFlg) = False Then

                        Dim DgvWidth As Integer = 0

                        With dvgVoltagePI
                            .Enabled = True
                            ' The row count follows the array length, which includes extended
                            ' entries when fDispExtMonitor is True.
                            If GridDataCommandment.Length > Point OrElse GridDataCommandment.Length < Point Then .RowCount = GridDataCommandment.Length
                            .ColumnHeadersHeight = 20

                            .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle2
                            .DefaultCellStyle = m_DefaultCellStyle2

                        End With
                        With dvgCICountPI
                            '行見出しテキスト： 
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_PI_CountHeader").ToString

                            '列の最小幅： 
                            .MinimumWidth = 5

                            '幅： 
                            .Width = 135

                            'セル内容のテキスト配置： 
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                            If .Visible = True Then DgvWidth = DgvWidth + .Width
                        End With
                        With dvgCIValuePI
                            '行見出しテキスト： 
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_PI_ValueHeader").ToString

                            '列の最小幅： 
                            .MinimumWidth = 5

                            '幅： 
                            .Width = 75

                            'セル内容のテキスト配置： 
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                            If .Visible = True Then DgvWidth = DgvWidth + .Width
                        End With
                        With dvgCIUnitPI
                            '行見出しテキスト： 
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_PI_UnitHeader").ToString

                            '列の最小幅： 
                            .MinimumWidth = 5

                            '幅： 
                            .Width = 50

                            'セル内容のテキスト配置： 
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                            If .Visible = True Then DgvWidth = DgvWidth + .Width
                        End With

                        ' With all three columns visible, 135+75+50 = 260, giving a width of 282.
                        dvgVoltagePI.Width = DgvWidth + 22
                    Else
                        With dvgVoltagePI
                            ' Later passes only resync the row count to the array.
                            If .RowCount <> GridDataCommandment.Length Then .RowCount = GridDataCommandment.Length
                        End With
                    End If

                    dvgVoltagePI.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

                    ' Cells are filled only after the row count matches the array, since
                    ' GetGridAmpPIDataSet indexes rows by array position.
                    myErrorFlg = GetGridAmpPIDataSet()

                End If

            End With

        End If

        Return myErrorFlg

    End Function

    ''' <summary>
    ''' モニタリング表示素材値取得関数
    ''' </summary>
    Private Function GetGridAmpPIDataObject() As Boolean

        Dim myErrorFlg As Boolean

        myErrorFlg = False

        Try

            Dim J As Integer
            Dim AmplifierNo As Integer
            Dim Point As Integer

            ' Fills GridDataCommandment from the amplifier tables, one slot per commandment
            ' selection. The upper bound is clamped to 0, so a count of 0 still yields one blank
            ' slot, which GetGridAmpPIData reads as no data.
            Point = m_CommandmentCount - 1
            If Point < 0 Then
                Point = 0
            End If
            ReDim GridDataCommandment(Point)
            With GridDataCommandment(0)
                .Code = ""
                .Name = ""
                .Value = 0.0
                .Unit = ""
            End With

            For J = 0 To m_CommandmentCount - 1
                ' Maps position J in the m_CommandmentKey selection to an amplifier index; a
                ' negative index leaves the slot blank.
                AmplifierNo = GLB_GetScaleSelectionHensuNo(m_CommandmentKey, J)
                With GridDataCommandment(J)
                    .Code = ""
                    .Name = ""
                    .Value = 0.0
                    .Unit = ""
                    ' Code is never set here; only Name, scaled Value and Unit come from the
                    ' amplifier.
                    If AmplifierNo >= 0 Then
                        .Name = GLB_Amplifier(AmplifierNo).Name
                        .Value = GetAmpliferScalingValue(AmplifierNo)
                        .Unit = GLB_Amplifier(AmplifierNo).Unit
                    End If
                End With
            Next

            '↓2016.10.03 拡張モニタリング機能追加
            If fDispExtMonitor = True Then
                ' Extended entries are appended after the base ones. Example: 4 base and 2
                ' extended give slots 0 to 5, with slots 4 and 5 taking extended selections 0 and
                ' 1.
                Point = m_CommandmentCount + m_ExtCommandmentCount - 1
                If Point < 0 Then Point = 0
                ' Preserve keeps the base slots already filled.
                ReDim Preserve GridDataCommandment(Point)

                For J = m_CommandmentCount To m_CommandmentCount + m_ExtCommandmentCount - 1
                    ' The extended selection is indexed from 0, hence J minus the base count.
                    AmplifierNo = GLB_GetExtScaleSelectionHensuNo(m_CommandmentKey, J - m_CommandmentCount)
                    With GridDataCommandment(J)
                        .Code = ""
                        .Name = ""
                        .Value = 0.0
                        .Unit = ""
                        If AmplifierNo >= 0 Then
                            .Name = GLB_ExtAmplifier(AmplifierNo).Name
                            .Value = GetExtAmpliferScalingValue(AmplifierNo)
                            .Unit = GLB_ExtAmplifier(AmplifierNo).Unit
                        End If
                    End With
                Next
            End If
            '↑2016.10.03 

            myErrorFlg = True

        Catch ex As Exception
            ' After an exception the array may be partly filled, and the result is False.
            myErrorFlg = False
        End Try

        Return myErrorFlg

    End Function

    ''' <summary>
    ''' モニタリングリスト表示設定関数
    ''' </summary>
    Private Function GetGridAmpPIDataSet() As Boolean

        Dim myErrorFlg As Boolean

        myErrorFlg = False

        Try

            Dim I As Integer

            For I = 0 To m_CommandmentCount - 1
                With dvgVoltagePI.Rows(I)
                    .Cells("dvgCICountPI").Value = GridDataCommandment(I).Name
                    .Cells("dvgCIValuePI").Value = CStr(GridDataCommandment(I).Value)
                    .Cells("dvgCIUnitPI").Value = GridDataCommandment(I).Unit
                End With
            Next

            '↓2016.10.03 拡張モニタリング機能追加
            If fDispExtMonitor = True Then
                ' Extended rows follow the base rows at the same indexes they have in
                ' GridDataCommandment.
                For I = m_CommandmentCount To m_CommandmentCount + m_ExtCommandmentCount - 1
                    With dvgVoltagePI.Rows(I)
                        .Cells("dvgCICountPI").Value = GridDataCommandment(I).Name
                        .Cells("dvgCIValuePI").Value = CStr(GridDataCommandment(I).Value)
                        .Cells("dvgCIUnitPI").Value = GridDataCommandment(I).Unit
                    End With
                Next
            End If
            '↑2016.10.03 

            myErrorFlg = True

        Catch ex As Exception
            myErrorFlg = False
        End Try

        Return myErrorFlg

    End Function

    ''' <summary>
    ''' ピン電圧軸抽出素材値取得関数
    ''' </summary>
    Private Function GetGridAmpAIDataObject() As Boolean

        Dim myErrorFlg As Boolean

        myErrorFlg = False

        Try

            Dim J As Integer
            Dim AmplifierNo As Integer
            Dim Point As Integer

            ' Builds GridDataPinVoltage like the commandment builder, but keyed by
            ' m_PinVoltageKey, without extended entries and with a pin code per entry. The upper
            ' bound is clamped to 0, so at least one slot exists.
            Point = m_PinVoltageCount - 1
            If Point < 0 Then
                Point = 0
            End If
            ReDim GridDataPinVoltage(Point)
            With GridDataPinVoltage(0)
                .Code = ""
                .Name = ""
                .Value = 0.0
                .Unit = ""
            End With

            For J = 0 To m_PinVoltageCount - 1
                ' A negative amplifier index leaves the slot blank, with an empty Code.
                AmplifierNo = GLB_GetScaleSelectionHensuNo(m_PinVoltageKey, J)
                With GridDataPinVoltage(J)
                    .Code = ""
                    .Name = ""
                    .Value = 0.0
                    .Unit = ""
                    If AmplifierNo >= 0 Then
                        ' Code holds the pin number the value belongs to; GetGridAmpAIDataSet
                        ' matches it against the grid rows.
                        .Code = GetPinAssignCodeAI(AmplifierNo)
                        .Name = GLB_Amplifier(AmplifierNo).Name
                        .Value = GetAmpliferScalingValue(AmplifierNo)
                        .Unit = GLB_Amplifier(AmplifierNo).Unit
                    End If
                End With
            Next

            myErrorFlg = True

        Catch ex As Exception
            myErrorFlg = False
        End Try

        Return myErrorFlg

    End Function


    ''' <summary>
    ''' Returns the pin number as text for amplifier indexes 1 to 3, and an empty string for any
    ''' other index. The result starts as a resource string for that index. It is replaced by the
    ''' PinNo of the first pin-assignment entry whose kind matches exactly.
    ''' </summary>
    Private Function GetPinAssignCodeAI(ByRef AmplifierNo As Integer) As String

        Dim strRet As String = ""
        Dim I As Integer
        Dim ArrayMax As Integer
        Dim StrKind As String
        Dim strret_PinA As String
        Select Case AmplifierNo
            Case 1
                strret_PinA = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage14_Code").ToString()
            Case 2
                strret_PinA = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage16_Code").ToString()
            Case 3
                strret_PinA = rm.GetString("FrmMonitor_FrmMonitor_PinVoltage18_Code").ToString()
            Case Else
                Return strRet
        End Select
        ' Same table choice as GetGridAIDataObject, so codes come from the table the grid rows
        ' were built from.
        If (GLB_SignalConvCount > 0) AndAlso (fPressEnable = False) Then
            ArrayMax = GLB_PinAssign_Press.Length - 1
            ' Exact match on m_InpCode3 followed by the index, e.g. m_InpCode3 & "2" for index 2,
            ' unlike the contains test used to pick grid rows.
            StrKind = m_InpCode3 & AmplifierNo.ToString
            For I = 0 To ArrayMax
                If GLB_PinAssign_Press(I).CommunicationKind = StrKind Then
                    strret_PinA = GLB_PinAssign_Press(I).PinNo
                    Exit For
                End If
            Next I
        Else
            ArrayMax = GLB_PinAssign.Length - 1
            StrKind = m_InpCode3 & AmplifierNo.ToString
            For I = 0 To ArrayMax
                If GLB_PinAssign(I).CommunicationKind = StrKind Then
                    strret_PinA = GLB_PinAssign(I).PinNo
                    Exit For
                End If
            Next I
        End If
        ' With no matching entry, the resource default is returned.
        strRet = strret_PinA
        Return strRet

    End Function

    ''' <summary>
    ''' ピン電圧グリッドリスト設定関数
    ''' </summary>
    Private Function GetGridAmpAIDataSet() As Boolean

        Dim myErrorFlg As Boolean

        myErrorFlg = False

        Try

            Dim I As Integer
            Dim J As Integer = 0

            For I = 0 To dvgInpDataAI.RowCount - 1
                With dvgInpDataAI.Rows(I)
                    ' Once every pin-voltage entry has been placed, the remaining rows show "---".
                    If J >= m_PinVoltageCount Then
                        .Cells("dvgCIValueAI").Value = "---"
                        .Cells("dvgCIUnitAI").Value = ""
                    Else
                        ' When row I's padded pin number equals entry J's trimmed and padded Code,
                        ' the value goes in and J moves on; otherwise the row shows "---".
                        ' Example: rows 01, 03, 05 and codes "3", "5" give ---, value 0, value 1.
                        ' An entry whose code matches no later row holds J in place, so every row
                        ' after it shows "---".
                        If (dvgInpDataAI.Rows(I).Cells("dvgCIPinNoAI").Value = Trim(GridDataPinVoltage(J).Code).PadLeft(2, "0"c)) Then
                            .Cells("dvgCIValueAI").Value = CStr(GridDataPinVoltage(J).Value)
                            .Cells("dvgCIUnitAI").Value = GridDataPinVoltage(J).Unit
                            J = J + 1
                        Else
                            .Cells("dvgCIValueAI").Value = "---"
                            .Cells("dvgCIUnitAI").Value = ""
                        End If
                    End If
                End With
            Next

            myErrorFlg = True

        Catch ex As Exception
            myErrorFlg = False
        End Try

        Return myErrorFlg

    End Function

    ''' <summary>
    ''' DOグリッドリスト表示処理関数
    ''' </summary>
    ''' <param name="p_SyoriFlg"></param>
    Private Function GetGridAmpDOData(ByVal p_SyoriFlg As Boolean) As Boolean

        ' Shapes and fills dvgVoltageDO from GridDataEnkoda, following the same steps as the
        ' commandment grid. Unlike the other grids, its height is not set here, so the placeholder
        ' row count comes from the grid's current height.
        Dim myErrorFlg As Boolean
        Dim I As Integer
        Dim J As Integer
        Static Point As Integer

        If LoadFlg = False Then

            With dvgVoltageDO
                .Enabled = False

                '0行目をデフォルトで表示する
                .RowCount = 1

                J = 0
                .Rows(J).Cells("dvgCOCountDO").Value = ""
                .Rows(J).Cells("dvgCOValueDO").Value = ""
                .Rows(J).Cells("dvgCOUnitDO").Value = ""

                ' Example: a height of 100 gives 100 \ 20 = 5, minus 1 = 4 placeholder rows.
                Point = .Height \ 20
                If Point > 1 Then
                    Point = Point - 1
                End If

                If Point > 0 Then
                    .RowCount = Point
                    .Rows(0).Selected = True
                End If

            End With
        End If

        If p_SyoriFlg = True Then

            myErrorFlg = GetGridAmpDODataObject()
            I = 0

            With GridDataEnkoda(I)
                ' Only slot 0 is checked. A blank first entry leaves the grid disabled with
                ' placeholder rows, and the builder's result is returned.
                If (.Code = "" And .Name = "" And .Value = 0.0 And .Unit = "") = False Then

                    If (LoadFlg) = False Then

                        Dim DgvWidth As Integer = 0

                        With dvgVoltageDO

                            .Enabled = True

                            If GridDataEnkoda.Length > Point OrElse GridDataEnkoda.Length < Point Then .RowCount = GridDataEnkoda.Length

                            .ColumnHeadersHeight = 20

                            .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle2
                            .DefaultCellStyle = m_DefaultCellStyle2

                        End With
                        With dvgCOCountDO
                            '行見出しテキスト： 
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_CountHeader").ToString

                            '列の最小幅： 
                            .MinimumWidth = 5

                            '幅： 
                            .Width = 135

                            'セル内容のテキスト配置： 
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                            If .Visible = True Then DgvWidth = DgvWidth + .Width
                        End With
                        With dvgCOValueDO
                            '行見出しテキスト： 
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_ValueHeader").ToString

                            '列の最小幅： 
                            .MinimumWidth = 5

                            '幅： 
                            .Width = 75

                            'セル内容のテキスト配置： 
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                            If .Visible = True Then DgvWidth = DgvWidth + .Width
                        End With
                        With dvgCOUnitDO
                            '行見出しテキスト： 
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_UnitHeader").ToString

                            '列の最小幅： 
                            .MinimumWidth = 5

                            '幅： 
                            .Width = 59

                            'セル内容のテキスト配置： 
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                            If .Visible = True Then DgvWidth = DgvWidth + .Width
                        End With

                        ' The visible columns sum to 135+75+59 = 269, giving 291 with all shown.
                        dvgVoltageDO.Width = DgvWidth + 22
                    Else
                        With dvgVoltageDO
                            ' Later passes compare the array length with the static Point kept
                            ' from the last LoadFlg False call, not with the current row count.
                            If GridDataEnkoda.Length > Point OrElse GridDataEnkoda.Length < Point Then .RowCount = GridDataEnkoda.Length
                        End With
                    End If

                    dvgVoltageDO.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

                    ' Cells are written only after the row count matches GridDataEnkoda; the
                    ' result of GetGridAmpDODataSet becomes the return value.
                    myErrorFlg = GetGridAmpDODataSet()

                End If

            End With

        End If

        Return myErrorFlg

    End Function

#End Region

End Class
End Namespace
