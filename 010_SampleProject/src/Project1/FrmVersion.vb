' Shows version and identity information for the software, an optional communication dongle, the
' connected amplifier, motor, encoder, settings files and optional scale in a two-column grid,
' reading every value from global state. On Load the form centers itself over Panaterm, sets fonts
' and titles, and configures the grid columns. On Shown, and again whenever F5 is pressed,
' DispVersionInfo runs SetVersion, recomputes fOnline from com.PTM and rebuilds the grid through
' DispVerGrid. DispVerGrid fills the grid in a fixed section order, adds rows for variable
' sections and resizes both the grid and the form.
Option Strict Off
Option Explicit On


Namespace Project1
Friend Class FrmVersion
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fixed extra height added below the grid when the form height is computed from the title
    ''' labels, grid, lblOxyPlot and OK button.
    ''' </summary>
    Const dvgVerUnderSize As Integer = 54
    Const dvgVerUnderSizeOpenSSLHide As Integer = 55

    ''' <summary>
    ''' True when com.PTM is nonzero. It is recomputed before each rebuild and decides whether CPU
    ''' version rows are added and whether empty value cells get the not-connected text.
    ''' </summary>
    Private fOnline As Boolean

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub FrmVersion_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' With Option Strict Off, "/" gives a Double that is implicitly rounded to Integer.
            ' For example, a parent 1000 wide and a form 400 wide give Left = Panaterm.Left + 300.
            ' Nothing is moved when Panaterm is minimized.
            Me.Left = Panaterm.Left + ((Panaterm.Width - Me.Width) / 2)
            Me.Top = Panaterm.Top + ((Panaterm.Height - Me.Height) / 2)
        End If
        Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)


        Me.Font = AppFonts.MiddleFont(False)
        lblOxyPlot.Font = AppFonts.SelectFont(11.25, False)
        lblTitle1.Font = AppFonts.SelectFont(18, True)
        lblTitle2.Font = AppFonts.SelectFont(16, True)

        ' Scrolling is turned on only when AutoScrolEnable returns True for this form's name and
        ' type.
        If AutoScrolEnable(Me.Name, Me.GetType) Then
            AutoScroll = True
        End If
        ' Both branches set the same title and tooltip. Only when GLB_ComEnable is True is row 1
        ' of VersionPanel1 removed; otherwise lblTitle2 gets the interface suffix.
        If GLB_ComEnable Then
            lblTitle1.Text = My.Application.Info.Title
            ToolTip1.SetToolTip(lblTitle1, My.Application.Info.ProductName)
            RemoveTableLayoutPanel(VersionPanel1, 1)
        Else
            lblTitle1.Text = My.Application.Info.Title
            lblTitle2.Text = " (RS232-RS485)"
            ToolTip1.SetToolTip(lblTitle1, My.Application.Info.ProductName)
        End If
        ' This Control-colored style becomes the column header style. DispVerGrid copies it onto
        ' section heading rows, and the offline pass then tells heading rows apart by this
        ' background color.
        Dim CellStyle1 As System.Windows.Forms.DataGridViewCellStyle

        CellStyle1 = New System.Windows.Forms.DataGridViewCellStyle
        CellStyle1.BackColor = System.Drawing.SystemColors.Control
        CellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        CellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        CellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText

        With dvgVer

            ' 列数と行数の設定

            .ColumnCount = 2
            ' Rows are created later in DispVerGrid; the grid starts empty here.
            .RowCount = 0

            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft

            'ﾍｯﾀﾞ文字の背景色
            .ColumnHeadersDefaultCellStyle = CellStyle1

            ' 行ヘッダの文字位置を指定
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

            ' 行ヘッダの幅　フィールドの設定
            .RowHeadersWidth = .Width * 0.05

            ' 行ヘッダを隠す
            .RowHeadersVisible = False
            ' 列ヘッダを隠す
            .ColumnHeadersVisible = False
            ' 列ヘッダの見出し設定
            .Columns(0).Name = rm.GetString("FrmVersion_FrmVersion_Koumoku").ToString
            ' Integer division keeps the widths whole. A grid 500 wide gives 500*53\100 = 265 and
            ' 500*4\10 = 200, so the two columns take 93% of the width.
            .Columns(0).Width = .Width * 53 \ 100

            .Columns(1).Name = rm.GetString("FrmVersion_FrmVersion_Value").ToString
            .Columns(1).Width = .Width * 4 \ 10
            '列ヘッダのソート停止
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

            '列幅の変更を許可
            .Columns(0).Resizable = DataGridViewTriState.True
            .Columns(1).Resizable = DataGridViewTriState.True

            ' 選択方法
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' 複数行選択を許可しない
            .MultiSelect = False


        End With


    End Sub

    ''' <summary>
    ''' The grid is filled here rather than in Load, so the column setup from Load is already in
    ''' place when rows are written.
    ''' </summary>
    Private Sub FrmVersion_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call DispVersionInfo()
        Me.Activate()
    End Sub

    ''' <summary>
    '''ダイアログの各ラベルにバージョンを設定
    ''' </summary>
    Private Sub DispVersionInfo()

        ' SetVersion runs before the grid reads the globals. fOnline is refreshed on every call,
        ' including the F5 refresh.
        SetVersion()
        fOnline = com.PTM <> 0
        ' Clearing first means DispVerGrid's RowCount assignment creates fresh, unstyled rows
        ' instead of reusing rows from the previous fill.
        dvgVer.RowCount = 0
        Call DispVerGrid()

    End Sub
    ''' <summary>
    ''' RowPoint starts at -1 and is incremented before each write, so it always holds the index of
    ''' the last row written. The base RowCount covers the fixed rows: 2 software rows, 4 amplifier
    ''' rows, 3 motor rows, 3 encoder rows and the settings heading make 13, and the 2 dongle rows
    ''' make 15 under Wi-Fi. Each variable row grows RowCount by one before it is written.
    ''' </summary>
    Private Sub DispVerGrid()
        Dim RowPoint As Integer = -1
        Dim i As Short
        Dim fBoudMode As Boolean = False
        ' This copy of the header style marks section heading rows. The offline pass recognizes
        ' them by its background color and leaves them blank.
        Dim defualtstyle As New Windows.Forms.DataGridViewCellStyle(dvgVer.ColumnHeadersDefaultCellStyle)
        dvgVer.ClearSelection()
        ' The grid is disabled while rows are added and is enabled again at the end of this
        ' method.
        dvgVer.Enabled = False
        If GLB_CommType = EnumCommType.usewifi Then
            dvgVer.RowCount = 15
        Else
            dvgVer.RowCount = 13
        End If
        '1の場合ボード側のボーレートを表示する
        If GLB_Model = 26 And GLB_DefVerNameCount > -1 Then
            fBoudMode = True
        End If

        '------------------------------------------------------------
        ' ソフトの見出しを表示する
        '------------------------------------------------------------
        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_PANATERM").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = ""
        dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
        dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle


        '------------------------------------------------------------
        ' ｿﾌﾄﾊﾞｰｼﾞｮﾝを表示する
        '------------------------------------------------------------
        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SoftVersion").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = My.Application.Info.Version.ToString

        If GLB_CommType = EnumCommType.usewifi Then
            '------------------------------------------------------------
            ' Dongleを表示する
            '------------------------------------------------------------
            RowPoint += 1
            dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_Dongle").ToString
            dvgVer.Rows(RowPoint).Cells(1).Value = ""
            dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
            dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle

            RowPoint += 1
            dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_DongleVersion").ToString
            dvgVer.Rows(RowPoint).Cells(1).Value = GLB_DongleVersion
        End If

        '------------------------------------------------------------
        ' アンプのＩＤを表示する
        '------------------------------------------------------------
        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_AMP").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = ""
        dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
        dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle


        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SeriesMei").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = GLB_SeriesMei

        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_HinBan").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = UTY_AstToNul(GLB_KiSyuMei)

        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SerialNo").ToString
        ' An all-zero serial is shown blank. When offline, the blank cell is later given the
        ' not-connected text.
        If GLB_AmpSerialNo = "00000000" Then
            dvgVer.Rows(RowPoint).Cells(1).Value = ""
        Else
            dvgVer.Rows(RowPoint).Cells(1).Value = GLB_AmpSerialNo
        End If


        If fOnline = True Then


            ' Adds a heading row, then two rows (version and revision) for each index from 0 to
            ' GLB_CpuVerExtCount inclusive. An entry is shown only if it is active and its version
            ' and revision are not both empty. Labels come from GLB_DefVerName at the same index.
            If fBoudMode = True Then
                RowPoint += 1
                dvgVer.RowCount += 1
                dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SoftVersion").ToString
                dvgVer.Rows(RowPoint).Cells(1).Value = ""
                dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
                dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle

                For i = 0 To GLB_CpuVerExtCount

                    If GLB_CpuVerExt(i).Active = True And Not (GLB_CpuVerExt(i).Version = "" And GLB_CpuVerExt(i).Revision = "") Then

                        RowPoint += 1
                        dvgVer.RowCount += 1
                        dvgVer.Rows(RowPoint).Cells(0).Value = GLB_DefVerName(i).NameVer
                        dvgVer.Rows(RowPoint).Cells(1).Value = GLB_CpuVerExt(i).Version

                        RowPoint += 1
                        dvgVer.RowCount += 1
                        dvgVer.Rows(RowPoint).Cells(0).Value = GLB_DefVerName(i).NameRev
                        dvgVer.Rows(RowPoint).Cells(1).Value = GLB_CpuVerExt(i).Revision


                    End If
                Next

            Else
                ' CPU 1 is always listed; CPUs 2 and 3 are listed only when active and not 0.0.
                ' The label is the resource text followed by index + 1. Version major 1 and minor
                ' 5 display as "1.05" because minor is padded to two digits.
                i = 0
                RowPoint += 1
                dvgVer.RowCount += 1
                dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SoftVersion") & (i + 1)
                dvgVer.Rows(RowPoint).Cells(1).Value = CStr(GLB_CpuVer(i).major) & "." & GLB_CpuVer(i).minor.ToString("00")

                For i = 1 To 2

                    If GLB_CpuVer(i).Active = True And Not (GLB_CpuVer(i).major = 0 And GLB_CpuVer(i).minor = 0) Then
                        RowPoint += 1
                        dvgVer.RowCount += 1
                        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SoftVersion") & (i + 1)
                        dvgVer.Rows(RowPoint).Cells(1).Value = CStr(GLB_CpuVer(i).major) & "." & GLB_CpuVer(i).minor.ToString("00")
                    End If
                Next

            End If


        End If
        ' In this mode the grid is sized to the rows written so far, ending with the CPU rows. For
        ' example, a row height of 22 with RowPoint 11 gives 22*12+5 = 269.
        If fBoudMode = True Then
            dvgVer.Height = dvgVer.Rows(0).Height * (RowPoint + 1) + 5
            Me.Height = lblTitle1.Height + lblTitle2.Height + dvgVer.Top + dvgVer.Height + lblOxyPlot.Height + cmdOK.Height + dvgVerUnderSize
        End If

        '------------------------------------------------------------
        ' ﾓｰﾀ名を表示する
        '------------------------------------------------------------

        RowPoint += 1
        ' The motor, encoder and settings rows written after this point fall outside the height
        ' computed above when fBoudMode is set.
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_MOTOR").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = ""
        dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
        dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle


        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_HinBan").ToString
        ' An empty model string is shown as not connected, whether or not the device is online.
        If GLB_MotModel.Model = "" Then
            dvgVer.Rows(RowPoint).Cells(1).Value = rm.GetString("FrmVersion_FrmVersion_NotConect").ToString
        Else
            dvgVer.Rows(RowPoint).Cells(1).Value = GLB_MotModel.Model
        End If

        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SerialNo").ToString
        If GLB_MotSerialNo = "00000000" Then
            dvgVer.Rows(RowPoint).Cells(1).Value = ""
        Else
            dvgVer.Rows(RowPoint).Cells(1).Value = GLB_MotSerialNo
        End If

        ' Without fBoudMode, the height is computed after the motor serial row, using the same
        ' formula as above.
        If Not fBoudMode Then
            dvgVer.Height = dvgVer.Rows(0).Height * (RowPoint + 1) + 5
            Me.Height = lblTitle1.Height + lblTitle2.Height + dvgVer.Top + dvgVer.Height + lblOxyPlot.Height + cmdOK.Height + dvgVerUnderSize
        End If

        '------------------------------------------------------------
        ' ｴﾝｺｰﾀﾞﾋﾞｯﾄ数を表示する
        '------------------------------------------------------------

        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_ENCODER").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = ""
        dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
        dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle

        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_ENCODER_type").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = GLB_DefEncName

        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_ENCODER_resolution").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = GLB_DefEncPpr

        '------------------------------------------------------------
        '設定ファイルのVersionを表示する
        '------------------------------------------------------------
        RowPoint += 1
        dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_OTHER").ToString
        dvgVer.Rows(RowPoint).Cells(1).Value = ""
        dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
        dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle


        ' Only settings files with a nonempty DateTime are listed. The Version is shown when
        ' present; otherwise the DateTime is shown.
        For i = 0 To GLB_SettingFileListCount - 1

            If GLB_SettingFileList(i).DateTime <> "" Then
                RowPoint += 1
                dvgVer.RowCount += 1
                dvgVer.Rows(RowPoint).Cells(0).Value = GLB_SettingFileList(i).Name
                If GLB_SettingFileList(i).Version = "" Then
                    dvgVer.Rows(RowPoint).Cells(1).Value = GLB_SettingFileList(i).DateTime
                Else
                    dvgVer.Rows(RowPoint).Cells(1).Value = GLB_SettingFileList(i).Version
                End If
            End If

        Next i

        '------------------------------------------------------------
        ' Scaleを表示する
        '------------------------------------------------------------
        If GLB_DefScaleEnabled = True Then
            ' All three scale rows (heading, type and ID) are reserved at once before they are
            ' written.
            dvgVer.RowCount += 3
            RowPoint += 1
            dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SCALE").ToString
            dvgVer.Rows(RowPoint).Cells(1).Value = ""
            dvgVer.Rows(RowPoint).Cells(0).Style = defualtstyle
            dvgVer.Rows(RowPoint).Cells(1).Style = defualtstyle


            RowPoint += 1
            dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SCALE_type").ToString
            If GLB_DefScaleName = "" Then
                dvgVer.Rows(RowPoint).Cells(1).Value = rm.GetString("FrmVersion_FrmVersion_NotConect").ToString
            Else
                dvgVer.Rows(RowPoint).Cells(1).Value = GLB_DefScaleName
            End If

            RowPoint += 1
            dvgVer.Rows(RowPoint).Cells(0).Value = rm.GetString("FrmVersion_FrmVersion_SCALE_id").ToString
            dvgVer.Rows(RowPoint).Cells(1).Value = GLB_DefScaleID
        End If


        ' オフライン処理
        If fOnline = False Then
            ' Under late binding an empty string compares equal to Nothing, so blank and
            ' all-zero-serial cells also match here. The background check skips heading rows so
            ' they stay blank.
            For i = 0 To dvgVer.RowCount - 1
                If dvgVer.Rows(i).Cells(1).Value = Nothing Then
                    If dvgVer.Rows(i).Cells(1).Style.BackColor <> dvgVer.ColumnHeadersDefaultCellStyle.BackColor Then
                        dvgVer.Rows(i).Cells(1).Value = rm.GetString("FrmVersion_FrmVersion_NotConect").ToString
                    End If
                End If
            Next
        End If
        dvgVer.Enabled = True

    End Sub

    ''' <summary>
    ''' F5 rebuilds the whole grid from the current globals without reopening the form.
    ''' </summary>
    Private Sub FrmVersion_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            Call DispVersionInfo()
        End If
    End Sub
    ''' <summary>
    ''' Removes the controls in removeRow and moves every control in later rows up one row. It then
    ''' removes any control left in the last row, drops one RowStyle and reduces RowCount by one.
    ''' </summary>
    Private Sub RemoveTableLayoutPanel(ByRef panel As TableLayoutPanel, ByVal removeRow As Integer)
        '列の消去(非表示にしたい行のコントロールを削除する)

        Dim i As Integer, j As Integer
        For i = 0 To panel.ColumnCount - 1
            Dim ctrl As Control = panel.GetControlFromPosition(i, removeRow)
            If ctrl IsNot Nothing Then
                '非表示にしたいコントロールを削除
                panel.Controls.Remove(ctrl)
            End If
        Next
        '行の消去(非表示にしたい行以降のコントロールを位置をずらす)
        For j = removeRow + 1 To panel.RowCount - 1
            For i = 0 To panel.ColumnCount - 1
                Dim ctrl As Control = panel.GetControlFromPosition(i, j)
                If ctrl IsNot Nothing Then
                    panel.SetRow(ctrl, j - 1)
                End If
            Next
        Next

        For i = 0 To panel.ColumnCount - 1
            Dim ctrl As Control = panel.GetControlFromPosition(i, panel.RowCount - 1)
            If ctrl IsNot Nothing Then
                panel.Controls.Remove(ctrl)
            End If
        Next
        ' The final style is removed, so every remaining style keeps its index and now applies to
        ' whichever row moved into that index.
        If (panel.RowStyles.Count > removeRow) Then
            panel.RowStyles.RemoveAt(panel.RowStyles.Count - 1)
        End If

        ' This guard keeps RowCount from going negative on an empty panel.
        If (panel.RowCount > 0) Then
            panel.RowCount -= 1
        End If

    End Sub

End Class
End Namespace
