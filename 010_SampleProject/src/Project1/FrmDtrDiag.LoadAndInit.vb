' Builds the diagnosis monitor form when it loads: it positions and decorates the window, wires up
' the help file, then prepares the parameter arrays, fonts, cell styles, controls and slider
' coordinates before showing data and starting the polling timer. InitDiagnosisPara flattens the
' slider and condition tables into the shared Paras_ arrays. InitCellColorFormat fills the shared
' font, color and cell style fields. Both run inside the Load handler in a fixed order.
' CheckActiveFunc reads one diagnosis value and switches the active-function controls from bit 0
' of it.
Namespace Project1
Partial Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets other parts of the class attach handlers to this grid with Handles clauses.
    ''' </summary>
    Public WithEvents dgv_DiagMon_Inertia As DataGridViewEx

    ''' <summary>
    ''' Builds the monitor and slider fonts and three cell styles that share the monitor font and
    ''' left alignment; the alert styles use the same colors whether or not a cell is selected.
    ''' </summary>
    Private Sub InitCellColorFormat()
        Dim backColor_AlertRose As Color
        backColor_AlertRose = Color.MistyRose

        Dim backColor_AlertRed As Color
        backColor_AlertRed = Color.OrangeRed

        Dim backColor_Depict As Color
        backColor_Depict = SystemColors.Window

        Dim foreColor_Depict As Color
        foreColor_Depict = Color.Black

        Dim selectionForeColor As Color
        selectionForeColor = SystemColors.ControlText

        m_MonitorFont = New Drawing.Font(AppFonts.MonitorFont(False).Name, _
          AppFonts.MonitorFont(False).Size, _
          FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))

        ' Slider text is 1.5 points smaller than the form font; for example a 9 pt form font gives
        ' 7.5 pt.
        m_SliderFont = New Drawing.Font(Font.Name, _
                                         CType(Me.Font.Size - 1.5, Single), _
                                         FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))

        BackColor_Rose = Color.MistyRose
        BackColor_Window = SystemColors.Window
        BackColor_LightGray = Color.LightGray
        BackColor_Red = Color.Red
        BackColor_LightBlue = Color.LightBlue
        BackColor_Green = Color.LimeGreen
        BackColor_Yellow = Color.Yellow
        BackColor_Black = Color.Black

        ' No BackColor is set here, and SelectionBackColor is the window color, so a selected
        ' plain cell is not shown with the usual highlight.
        m_DefaultCellStyle = New DataGridViewCellStyle()
        m_DefaultCellStyle.Font = m_MonitorFont
        m_DefaultCellStyle.SelectionBackColor = backColor_Depict
        m_DefaultCellStyle.SelectionForeColor = selectionForeColor
        m_DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        ' Selection colors match the normal colors, so selecting an alert cell keeps its rose or
        ' red background visible.
        m_CellStyle_Rose = New DataGridViewCellStyle()
        m_CellStyle_Rose.Font = m_MonitorFont
        m_CellStyle_Rose.BackColor = backColor_AlertRose
        m_CellStyle_Rose.ForeColor = foreColor_Depict
        m_CellStyle_Rose.SelectionBackColor = backColor_AlertRose
        m_CellStyle_Rose.SelectionForeColor = foreColor_Depict
        m_CellStyle_Rose.Alignment = DataGridViewContentAlignment.MiddleLeft

        m_CellStyle_Red = New DataGridViewCellStyle()
        m_CellStyle_Red.Font = m_MonitorFont
        m_CellStyle_Red.BackColor = backColor_AlertRed
        m_CellStyle_Red.ForeColor = foreColor_Depict
        m_CellStyle_Red.SelectionBackColor = backColor_AlertRed
        m_CellStyle_Red.SelectionForeColor = foreColor_Depict
        m_CellStyle_Red.Alignment = DataGridViewContentAlignment.MiddleLeft

    End Sub


    Private Sub FrmDtrDiag_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The main toolbar stays disabled while the form initializes and is enabled again at the
        ' end of this handler.
        Panaterm.ToolStrip1.Enabled = False

        ' A Manual start position is needed, or the (0,0) Location set next would be ignored.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual

        Me.Location = New System.Drawing.Point(0, 0)

        Me.Icon = GLB15.rm.GetObject("IcoPANATERM")

        ErrorClose = False                                   '2010/09/08 ADD
        Recv.Image = ImageList1.Images(5)
        Send.Image = ImageList1.Images(0)
        tbExit.Image = ImageList1.Images(8)
        EEP.Image = ImageList1.Images(11)
        ScreenCap.Image = ImageList1.Images(12)

        ' The manual path is built from a language prefix read from resources; help is turned on
        ' only when that file exists on disk.
        Dim HelpNmspc As String = "help\" + GLB15.rm.GetString("defFileLanguage") + "SignMonitor.pdf" '信号モニタのハンドラ
        HelpNmspc = UTY_AppFullPath(HelpNmspc)           '絶対Pathに変換
        If System.IO.File.Exists(HelpNmspc) = True Then
            Me.HelpProvider1.HelpNamespace = HelpNmspc
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""           '信号モニタのマニュアルが無い時はヘルプを使用不能とする
            Me.HelpProvider1.SetShowHelp(Me, False)           'ヘルプを使用不能の時に、ActiveXコントロール上からの関連付け
        End If

        ' オートスクロール
        If AutoScrolEnable(Me.Name, Me.GetType()) = True Then
            Me.AutoScroll = True
        End If

        ' Parameter arrays are built before styles, controls and slider coordinates; the Boolean
        ' result is not checked.
        Call InitDiagnosisPara()

        '計算データより各コントロール配色を設定
        Call InitCellColorFormat()

        Call InitDiagnosisControl()

        '計算データよりサーフォーマスライダーに対応する座標を設定
        Call InitSliderCoordinate()

        Me.ShowData()

        ' LoadFlg is set only after the first ShowData call has finished.
        LoadFlg = True

        Me.TimScrCap.Enabled = False
        Me.TimPolling.Enabled = True

        Panaterm.ToolStrip1.Enabled = True

    End Sub

    ''' <summary>
    ''' Reads the diagnosis value at address 1; bit 0 decides the radio buttons and fActiveFunc,
    ''' e.g. 3 gives enabled and 2 gives disabled.
    ''' </summary>
    Private Sub CheckActiveFunc()
        Const Adrs As Byte = &H1

        msd_cmd.MSDA_GetDiagnosisData(Adrs, PVT_MonitorValue)

        If (PVT_MonitorValue And &H1) Then
            rbtnEnable.Checked = True
            Me.fActiveFunc = True
        Else
            rbtnDisable.Checked = True
            Me.fActiveFunc = False
        End If

        SetActiveCtrl(Me.fActiveFunc)

    End Sub

    ''' <summary>
    ''' 診断可能一覧画面で使用するパラメータセットの作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Function InitDiagnosisPara() As Boolean

        ' Returns True only when every step finishes; any exception is caught and False is
        ' returned, leaving the arrays partly built.
        Dim Index As Integer = 0I

        Dim indexer As Integer = 0I
        Dim fEnd As Boolean = False

        Try
            ' ReDim to bound 0 leaves one element in each array, so the UBound and Length calls
            ' below still work when no records match.
            ReDim Paras_UpperLimit(Index)
            ReDim Paras_LowerLimit(Index)
            ReDim Paras_Condition(Index)

            ' The bound is inclusive, so Count+1 records are read.
            For Index = 0I To Glb0.GLB_SignFacterCount

                Dim editRec As Glb0.strctSignFacter = Glb0.GLB_SignFacter(Index)

                ' Each Slider record yields one upper entry (Assort1/No1) and one lower entry
                ' (Assort2/No2), and Indexlist keeps its source index; for example sliders at
                ' records 0 and 2 give Indexlist = {0, 2}.
                If editRec.Type = Type_Slider Then
                    ReDim Preserve Paras_UpperLimit(indexer)
                    Paras_UpperLimit(indexer).assortment = editRec.Assort1
                    Paras_UpperLimit(indexer).no = editRec.No1

                    ReDim Preserve Paras_LowerLimit(indexer)
                    Paras_LowerLimit(indexer).assortment = editRec.Assort2
                    Paras_LowerLimit(indexer).no = editRec.No2

                    ReDim Preserve Indexlist(indexer)
                    Indexlist(indexer) = Index

                    indexer += 1I
                End If
            Next

            For Index = 0I To Glb0.GLB_SignConditionCount

                Dim editRec As Glb0.strctSignCondition = Glb0.GLB_SignCondition(Index)

                ReDim Preserve Paras_Condition(Index)
                Paras_Condition(Index).assortment = editRec.Assort
                Paras_Condition(Index).no = editRec.No

            Next

            ' Each pre list gets one more element than its source array; an upper list with UBound
            ' 1 gives preUpperList bounds 0 to 2.
            ReDim Preserve preUpperList(UBound(Paras_UpperLimit) + 1)
            ReDim Preserve preLowerList(UBound(Paras_LowerLimit) + 1)
            ReDim Preserve preConditionList(UBound(Paras_Condition) + 1)

            ' Paras_DiagPara holds upper, then lower, then condition entries; lengths 2, 2 and 3
            ' give 7 elements, with the lower entries starting at 2 and the condition entries at
            ' 4.
            ReDim Paras_DiagPara(Paras_UpperLimit.Length + Paras_LowerLimit.Length + Paras_Condition.Length - 1)
            System.Array.Copy(Paras_UpperLimit, Paras_DiagPara, Paras_UpperLimit.Length)
            System.Array.Copy(Paras_LowerLimit, 0, Paras_DiagPara, Paras_UpperLimit.Length, Paras_LowerLimit.Length)
            System.Array.Copy(Paras_Condition, 0, Paras_DiagPara, Paras_UpperLimit.Length + Paras_LowerLimit.Length, Paras_Condition.Length)

            fEnd = True

        Catch ex As Exception

        End Try

        Return fEnd

    End Function


End Class
End Namespace
