' Shows and edits the four velocity settings, two tables of four rows each, that are picked by the
' on/off states of up to three input pins, and it monitors those pins live. The constructor runs
' SetPanelDefine, InitControl and SetDefine in that order, because SetDefine writes into grid
' columns and monitor rows that InitControl creates. After that, the host calls Monitor
' repeatedly, and DispLogicStatus turns the pin bits into cell colours and the name of the active
' setting. Edits in the Value column are scaled back and raised through ValueChanged. This happens
' only after LoadFlg becomes True.
Namespace Project1
Public Class UscVelIntCom

    'NO3 速度制御(外部指令/内部指令)
    '
    Public Enum ColumnName As Integer
        Pin1 = 0
        Pin2
        Name
        Value
        Unit
        Assortment
        No
        Scale
    End Enum

    Private m_PanelNo As Integer

    ''' <summary>
    ''' Set only by the constructor. SetPanelDefine and SetDefine use it to pick the image set and
    ''' the string-table entry.
    ''' </summary>
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property

    Public LoadFlg As Boolean               '初期表示中はFalse        

    Private m_VelComType As Integer         '0:速度制御入力選択1 1:速度制御入力選択2 2:速度制御入力選択3 3:速度制御入力選択4
                                            '
    Public Property VelComType() As Integer
        Get
            Return m_VelComType
        End Get
        Set(ByVal Value As Integer)
            '表示内容を更新
            If Value <> m_VelComType Then
                Dim imagePath As String = ""
                Dim i As Integer                
                '
                For i = 0 To 3
                    If Value = FrmWizard.m_ParaValues_VelComSel(i) Then
                        imagePath = GLB_GetImgFilePath(ImageName(i))
                        Exit For
                    End If
                Next
                
                '表示内容を更新
                If imagePath <> "" Then
                    ' The old image is disposed only after the new one is shown, so the PictureBox
                    ' never holds a disposed image. Image.FromFile keeps its file open until the
                    ' image is disposed.
                    Dim oldImage As Image = PictureBox3.Image
                    PictureBox3.Image = Image.FromFile(imagePath)
                    If oldImage IsNot Nothing Then
                        oldImage.Dispose()
                    End If
                End If
                m_VelComType = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised with the unscaled setting value plus the hidden Assortment and No cells of the edited
    ''' row.
    ''' </summary>
    Public Event ValueChanged(ByVal val As Integer, ByVal assortment As Integer, ByVal no As Integer)

    ''' <summary>
    ''' Monitor cell styles: DispLogicStatus uses Rose for a pin that reads off and Red for one that
    ''' reads on.
    ''' </summary>
    Private m_CellStyle_Rose As DataGridViewCellStyle
    Private m_CellStyle_Red As DataGridViewCellStyle
    ''' <summary>
    ''' Kept in fields so that Monitor can put the header font back if it has been replaced.
    ''' </summary>
    Private m_ColumnHeaderDefaultCellStyle As DataGridViewCellStyle
    Private m_HeaderFont As Font


    '
    '//パネルと設定コントロールの初期化
    '
    Private Sub InitControl()
        Dim defstyle As New DataGridViewCellStyle
        Dim grayfonstyle As New DataGridViewCellStyle
        Dim i As Integer

        ' These two captions fill the Pin1 and Pin2 cells and are appended to Label2.
        Dim caption_on As String = rm.GetString("FrmWizard_UscVelIntCom_ON")
        Dim caption_off As String = rm.GetString("FrmWizard_UscVelIntCom_OFF")


        m_HeaderFont = AppFonts.MiddleFont(False)
        m_ColumnHeaderDefaultCellStyle = New DataGridViewCellStyle
        m_ColumnHeaderDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
        m_ColumnHeaderDefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
        m_ColumnHeaderDefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        m_ColumnHeaderDefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        m_ColumnHeaderDefaultCellStyle.Font = m_HeaderFont

        m_CellStyle_Rose = New System.Windows.Forms.DataGridViewCellStyle
        m_CellStyle_Rose.BackColor = System.Drawing.Color.MistyRose
        m_CellStyle_Rose.ForeColor = System.Drawing.Color.Black
        m_CellStyle_Rose.SelectionBackColor = System.Drawing.Color.MistyRose
        m_CellStyle_Rose.SelectionForeColor = System.Drawing.Color.Black
        m_CellStyle_Red = New System.Windows.Forms.DataGridViewCellStyle
        m_CellStyle_Red.BackColor = System.Drawing.Color.OrangeRed
        m_CellStyle_Red.ForeColor = System.Drawing.Color.Black
        m_CellStyle_Red.SelectionBackColor = System.Drawing.Color.OrangeRed
        m_CellStyle_Red.SelectionForeColor = System.Drawing.Color.Black

        defstyle.BackColor = System.Drawing.SystemColors.Control
        defstyle.ForeColor = System.Drawing.SystemColors.WindowText
        defstyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        defstyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText

        grayfonstyle.BackColor = System.Drawing.SystemColors.Window
        grayfonstyle.ForeColor = System.Drawing.SystemColors.ControlText
        grayfonstyle.SelectionBackColor = System.Drawing.SystemColors.Window
        grayfonstyle.SelectionForeColor = System.Drawing.SystemColors.ControlText


        '
        '枠 DataGridViewの設定
        '
        dgvSetting1.DefaultCellStyle = defstyle
        dgvSetting1.BackgroundColor = System.Drawing.SystemColors.Control
        dgvSetting1.ColumnHeadersDefaultCellStyle = m_ColumnHeaderDefaultCellStyle
        ' Both setting grids get the same styles and columns, so any row or column index is valid
        ' in either one.
        Call InitDgvSetting(dgvSetting1)
        '
        dgvSetting2.DefaultCellStyle = defstyle
        dgvSetting2.BackgroundColor = System.Drawing.SystemColors.Control
        dgvSetting2.ColumnHeadersDefaultCellStyle = m_ColumnHeaderDefaultCellStyle
        Call InitDgvSetting(dgvSetting2)

        '値を設定
        For i = 0 To 3
            If (i And &H1) Then
                dgvSetting1.Rows(i).Cells(ColumnName.Pin1).Value = caption_on
                dgvSetting2.Rows(i).Cells(ColumnName.Pin1).Value = caption_on
            Else
                dgvSetting1.Rows(i).Cells(ColumnName.Pin1).Value = caption_off
                dgvSetting2.Rows(i).Cells(ColumnName.Pin1).Value = caption_off
            End If
            If (i And &H2) Then
                dgvSetting1.Rows(i).Cells(ColumnName.Pin2).Value = caption_on
                dgvSetting2.Rows(i).Cells(ColumnName.Pin2).Value = caption_on
            Else
                dgvSetting1.Rows(i).Cells(ColumnName.Pin2).Value = caption_off
                dgvSetting2.Rows(i).Cells(ColumnName.Pin2).Value = caption_off
            End If
        Next

        '
        With dgvMonitor
            .ColumnHeadersDefaultCellStyle = m_ColumnHeaderDefaultCellStyle
            ' One monitor row for each of the three pin signs that SetDefine looks up. The rows
            ' must exist before SetDefine writes into them.
            .RowCount = 3
            .DefaultCellStyle = grayfonstyle
        End With
        dgvCPinName.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LI_PinNameHeader")
        dgvCPinNo.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LI_PinNoHeader")
        dgvCSign.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LI_PinSignHeader")

    End Sub


    ''' <summary>
    ''' Builds exactly 8 columns, one per ColumnName member, and 4 rows. Only Value is editable.
    ''' Unit, Assortment, No and Scale are hidden and only carry data for the event and the monitor
    ''' text.
    ''' </summary>
    Private Sub InitDgvSetting(ByRef dgv As Project1.DataGridViewEx)

        '列数行数設定
        dgv.ColumnCount = 8
        dgv.RowCount = 4

        '列設定

        'PIN1
        dgv.Columns(ColumnName.Pin1).Name = rm.GetString("FrmWizard_UscVelIntCom_PIN1Header")
        dgv.Columns(ColumnName.Pin1).ReadOnly = True
        dgv.Columns(ColumnName.Pin1).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Pin1).Width = 72

        'PIN2
        dgv.Columns(ColumnName.Pin2).Name = rm.GetString("FrmWizard_UscVelIntCom_PIN2Header")
        dgv.Columns(ColumnName.Pin2).ReadOnly = True
        dgv.Columns(ColumnName.Pin2).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Pin2).Width = 72

        '名称
        dgv.Columns(ColumnName.Name).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgv.Columns(ColumnName.Name).Name = rm.GetString("FrmWizard_UscVelIntCom_NameHeader")
        dgv.Columns(ColumnName.Name).ReadOnly = True
        dgv.Columns(ColumnName.Name).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Name).Width = 145

        '設定値
        dgv.Columns(ColumnName.Value).Name = rm.GetString("FrmWizard_UscVelIntCom_ValueHeader")
        dgv.Columns(ColumnName.Value).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Value).Width = 90

        '単位
        dgv.Columns(ColumnName.Unit).Name = rm.GetString("FrmWizard_UscVelIntCom_UnitHeader")
        dgv.Columns(ColumnName.Unit).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Unit).Visible = False

        '倍率分子
        dgv.Columns(ColumnName.Assortment).Name = rm.GetString("FrmWizard_UscVelIntCom_AssortmentHeader")
        dgv.Columns(ColumnName.Assortment).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Assortment).Visible = False

        'ナンバー
        dgv.Columns(ColumnName.No).Name = rm.GetString("FrmWizard_UscVelIntCom_NoHeader")
        dgv.Columns(ColumnName.No).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.No).Visible = False

        '倍率分母
        dgv.Columns(ColumnName.Scale).Name = rm.GetString("FrmWizard_UscVelIntCom_ScaleHeader")
        dgv.Columns(ColumnName.Scale).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns(ColumnName.Scale).Visible = False

    End Sub

    '
    '//パネル固有の定義付(１回のみ)
    '
    Private Function SetPanelDefine() As Boolean

        Dim fOK As Boolean = False

        Select Case m_PanelNo

            Case 9    'NO3 速度制御(外部指令/内部指令)

                ' The order must follow the selection values compared in the VelComType setter,
                ' because index i of one stands for index i of the other.
                ImageName = {"VelComSel1.png", "VelComSel2.png", "VelComSel3.png", "VelComSel4.png"}

                fOK = True

        End Select

        Return fOK

    End Function

    ''' <summary>
    ''' Stays Nothing unless SetPanelDefine succeeds.
    ''' </summary>
    Private ImageName() As String           '画像ファイル名


    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        Dim fOK As Boolean = False

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        '
        'パネル固有の値を設定
        m_PanelNo = no
        ' When this step fails, InitControl and SetDefine are skipped. The controls stay as the
        ' designer left them and the step layout is hidden.
        If SetPanelDefine() Then
            'パネルと設定コントロールの初期化
            Call InitControl()
            '定義設定
            fOK = SetDefine()
        End If
        '
        If fOK Then
            'オフライン中はモニタ表示しない
            If fOnline AndAlso Me.dgvMonitor.RowCount > 0 Then
                Me.Panel4.Visible = True
            Else
                Me.Panel4.Visible = False
            End If

            ' Clearing the flag keeps the grid event handlers inactive while the rest of the setup
            ' runs. They react only after something sets LoadFlg to True.
            LoadFlg = False

        Else
            Me.tlpStep.Visible = False
        End If

    End Sub

    '
    '//定義設定
    '
    Private Function SetDefine() As Boolean

        Dim n As Integer
        Dim i As Integer
        Dim pindex As Integer     'パネル定義インデックス
        Dim fOK As Boolean = False
        Dim msg As String

        pindex = -1

        Try
            ' Fewer than 9 entries in use_para counts as an unusable panel definition.
            If Glb0.GLB_WizardSetting(m_PanelNo).use_para.Length < 9 Then
                Exit Try
            End If

            '---------------------------------------------------------------------------------
            'パネル定義インデックス検索
            '
            n = Glb0.GLB_WizardVelocityInternalCommandStringCount - 1
            ' The first matching entry wins, and pindex stays -1 when none matches.
            For i = 0 To n
                If Glb0.GLB_WizardVelocityInternalCommandString(i).p_no = m_PanelNo Then
                    pindex = i
                    Exit For
                End If
            Next
            If pindex < 0 Then
                Exit Try
            End If

            '
            'パラメータタイトル設定（プロパティ用）
            Me.dgvSetting1.Columns(ColumnName.Name).HeaderText = Glb0.GLB_WizardVelocityInternalCommandString(pindex).para_title
            Me.dgvSetting2.Columns(ColumnName.Name).HeaderText = Glb0.GLB_WizardVelocityInternalCommandString(pindex).para_title
            'パラメータタイトル設定（設定値用）
            Me.dgvSetting1.Columns(ColumnName.Value).HeaderText = Glb0.GLB_WizardVelocityInternalCommandString(pindex).value_title
            Me.dgvSetting2.Columns(ColumnName.Value).HeaderText = Glb0.GLB_WizardVelocityInternalCommandString(pindex).value_title
            'パネル説明設定
            '
            Me.lblMessage.Text = Glb0.GLB_WizardVelocityInternalCommandString(pindex).message
            ' An empty message hides the label so that it takes up no visible space.
            If Me.lblMessage.Text = "" Then
                Me.lblMessage.Visible = False
            End If

            n = Glb0.GLB_LogicalSignalCount - 1
            For i = 0 To n
                '
                If Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign = Glb0.GLB_WizardVelocityInternalCommandString(pindex).pin_sign(0) Then                      'VelIntCom_1
                    Me.dgvSetting1.Columns(ColumnName.Pin1).HeaderText = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    Me.dgvSetting2.Columns(ColumnName.Pin1).HeaderText = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    Me.dgvMonitor.Rows(0).Cells("dgvCPinNo").Value = Glb0.GLB_LogicalSignal(i).PinNo
                    Me.dgvMonitor.Rows(0).Cells("dgvCPinName").Value = Glb0.GLB_LogicalSignal(i).Speed.CommunicationName
                    Me.dgvMonitor.Rows(0).Cells("dgvCSign").Value = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    '
                ElseIf Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign = Glb0.GLB_WizardVelocityInternalCommandString(pindex).pin_sign(1) Then                      'VelIntCom_2
                    Me.dgvSetting1.Columns(ColumnName.Pin2).HeaderText = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    Me.dgvSetting2.Columns(ColumnName.Pin2).HeaderText = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    Me.dgvMonitor.Rows(1).Cells("dgvCPinNo").Value = Glb0.GLB_LogicalSignal(i).PinNo
                    Me.dgvMonitor.Rows(1).Cells("dgvCPinName").Value = Glb0.GLB_LogicalSignal(i).Speed.CommunicationName
                    Me.dgvMonitor.Rows(1).Cells("dgvCSign").Value = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    '
                ElseIf Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign = Glb0.GLB_WizardVelocityInternalCommandString(pindex).pin_sign(2) Then
                    msg = Glb0.GLB_LogicalSignal(i).Speed.CommunicationName + "(" + Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign + ") = "
                    Me.Label1.Tag = msg
                    Me.Label2.Text = msg + rm.GetString("FrmWizard_UscVelIntCom_ON")
                    Me.dgvMonitor.Rows(2).Cells("dgvCPinNo").Value = Glb0.GLB_LogicalSignal(i).PinNo
                    Me.dgvMonitor.Rows(2).Cells("dgvCPinName").Value = Glb0.GLB_LogicalSignal(i).Speed.CommunicationName
                    Me.dgvMonitor.Rows(2).Cells("dgvCSign").Value = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                    '
                End If
            Next
            '
            'Nothing表示行を削除
            '
            n = Me.dgvMonitor.RowCount

            For i = 2 To 0 Step -1
                'pinデータなし
                If IsNumeric(Me.dgvMonitor.Rows(i).Cells("dgvCPinNo").Value) = False Then
                    Me.dgvMonitor.Rows(i).Visible = False
                    n = n - 1
                End If
            Next
            ' With all three rows hidden, the monitor is emptied. The constructor and Monitor then
            ' treat it as having nothing to show.
            If n <= 0 Then
                Me.dgvMonitor.RowCount = 0
            End If

            lblMonTitle.Text = rm.GetString("FrmWizard_OnlineCheck_Text")
            '
            m_VelComType = -1
            '
            fOK = True
            '
        Catch ex As Exception
        End Try

        Return fOK

    End Function

    '
    '//モニタ表示
    '
    Public Sub Monitor(ByRef fOnline As Boolean)

        ' Puts the shared header style back to the font chosen in InitControl whenever its Font no
        ' longer refers to that font object.
        If m_ColumnHeaderDefaultCellStyle.Font IsNot m_HeaderFont Then
            m_ColumnHeaderDefaultCellStyle.Font = m_HeaderFont
        End If

        '２ページ目の表示
        If Me.tlpStep.Visible AndAlso Me.dgvMonitor.RowCount > 0 Then
            If fOnline Then
                DispLogicStatus()
            End If
            ' Visibility is changed and the panel repainted only when the online state differs
            ' from the current visibility.
            If Me.Panel4.Visible <> fOnline Then
                Me.Panel4.Visible = fOnline
                Me.Panel4.Refresh()
            End If
        End If

    End Sub

    '
    Private Sub DispLogicStatus()
        Dim row, idx, bit As Integer
        ' val starts at 1, and each visible row that reads on adds 2^row: 1 for row 0, 2 for row 1
        ' and 4 for row 2. val therefore ends between 1 and 8.
        Dim val As Integer = 1
        Dim msg As String

        For row = 0 To Me.dgvMonitor.RowCount - 1
            If Me.dgvMonitor.Rows(row).Visible Then
                ' Pin numbers start at 1 and are packed 8 per entry. For pin 10, idx = 9 \ 8 = 1
                ' and bit = 1 << (9 Mod 8) = 2, so the code tests bit value 2 of the GLB_Amplifier
                ' entry at 34 + 1.
                idx = (Me.dgvMonitor.Rows(row).Cells("dgvCPinNo").Value - 1) \ 8
                bit = &H1 << ((Me.dgvMonitor.Rows(row).Cells("dgvCPinNo").Value - 1) Mod 8)

                If (GLB_Amplifier(34 + idx).Value And bit) = 0 Then
                    Me.dgvMonitor.Rows(row).Cells("dgvCSign").Style = m_CellStyle_Rose
                Else
                    Me.dgvMonitor.Rows(row).Cells("dgvCSign").Style = m_CellStyle_Red
                    val = val + 2 ^ row

                End If
            End If
        Next

        ' For val 1 to 4 the on bits of rows 0 and 1 pick dgvSetting1 row val-1, and for val 5 to
        ' 8 row 2 is on and picks dgvSetting2 row val-5. For example, rows 0 and 2 on give val =
        ' 1+1+4 = 6, which is dgvSetting2 row 1.
        If val >= 1 AndAlso val <= 4 Then
            msg = Me.dgvSetting1.Rows(val - 1).Cells(ColumnName.Name).Value
            ' When val is 4 and the current VelComType equals the third selection value, only the
            ' name is shown, without value and unit.
            If val <> 4 OrElse m_VelComType <> FrmWizard.m_ParaValues_VelComSel(2) Then
                msg = msg + " = " + Me.dgvSetting1.Rows(val - 1).Cells(ColumnName.Value).Value.ToString + " [" + Me.dgvSetting1.Rows(val - 1).Cells(ColumnName.Unit).Value.ToString + "]"
            End If
        ElseIf val >= 5 AndAlso val <= 8 Then
            '
            msg = Me.dgvSetting2.Rows(val - 5).Cells(ColumnName.Name).Value + " = " + Me.dgvSetting2.Rows(val - 5).Cells(ColumnName.Value).Value.ToString + " [" + Me.dgvSetting2.Rows(val - 5).Cells(ColumnName.Unit).Value.ToString + "]"
            '
        Else
            msg = ""
        End If
        Me.lblMonName.Text = msg
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------
    ' イベント ： 値が変わりました
    '
    Private Sub DataGridView_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvSetting1.CellValueChanged, dgvSetting2.CellValueChanged

        ' Only edits in the Value column after loading raise ValueChanged. The values written into
        ' cells during setup do not.
        If Me.LoadFlg = True Then
            If e.ColumnIndex = ColumnName.Value Then
                Dim dgv As DataGridView = TryCast(sender, DataGridView)
                If dgv IsNot Nothing Then
                    Dim associate As Integer = dgv.Rows(e.RowIndex).Cells(ColumnName.Assortment).Value
                    Dim no As Integer = dgv.Rows(e.RowIndex).Cells(ColumnName.No).Value
                    ' The shown value is divided by the hidden Scale cell and rounded by CInt. For
                    ' example, 1500 with a Scale of 10 gives 150, and .5 results round to the even
                    ' integer.
                    Dim value As Integer = CInt(dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value / dgv.Rows(e.RowIndex).Cells(ColumnName.Scale).Value)

                    RaiseEvent ValueChanged(value, associate, no)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With Up or Down pressed, the first selected row gets its Value cell selected, which keeps
    ''' keyboard row moves on the editable column.
    ''' </summary>
    Private Sub DataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvSetting1.KeyDown, dgvSetting2.KeyDown
        If Me.LoadFlg = True Then
            Dim index As Integer
            Dim dgv As DataGridView = TryCast(sender, DataGridView)

            If dgv IsNot Nothing Then
                Dim max As Integer = dgv.RowCount - 1
                Select Case e.KeyCode
                    Case Windows.Forms.Keys.Up, Windows.Forms.Keys.Down
                        For index = 0 To max
                            If dgv.Rows(index).Selected Then
                                dgv.Rows(index).Cells(ColumnName.Value).Selected = True
                                Exit For
                            End If
                        Next
                End Select
            End If
        End If
    End Sub

    Private Sub DataGridView_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvSetting1.CellMouseClick, dgvSetting2.CellMouseClick

        If Me.LoadFlg = True Then
            Dim dgv As DataGridView = TryCast(sender, DataGridView)
            If dgv IsNot Nothing Then
                ' A RowIndex of -1 is the column header, and it is skipped. A click on any cell of
                ' a row selects that row's Value cell instead.
                If e.RowIndex >= 0 Then
                    dgv.Rows(e.RowIndex).Cells(ColumnName.Value).Selected = True
                End If
            End If
        End If
    End Sub


End Class
End Namespace
