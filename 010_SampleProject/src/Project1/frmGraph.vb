' Partial form class that, once the designer's InitializeComponent has run, fills its control
' arrays, attaches one shared set of handlers to each cursor scrollbar and each item checkbox, and
' then makes itself an MDI child of the main form and shows that form. Its read-only properties
' build paths to the condition files under the app data folder. The file extension switches
' between wgc5 and wgc6 according to ModeA6Extention, except for the temporary file.
Namespace Project1
Partial Class FrmGraph
    Inherits System.Windows.Forms.Form

    Public WithEvents ChkProhibition As System.Windows.Forms.CheckBox
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents lblSmpIntA6 As System.Windows.Forms.Label
    Public WithEvents LblSmpTimHdA6 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents LblSmpTimA6 As System.Windows.Forms.Label
    Public WithEvents nudSampling As System.Windows.Forms.NumericUpDown

    '***************************************************************
    '****  水平スクロールバー/チェックボックス/グラフパネル配列設定
    '***************************************************************
    Public HScr(3) As TrackBar
    Public VScr(3) As TrackBar
    ''' <summary>
    ''' Seven checkboxes, indexes 0 to 6, all created in the constructor and all sharing one
    ''' CheckStateChanged handler.
    ''' </summary>
    Public ChkItem(6) As CheckBox
    Public HScrCur(1) As HScrollBar
    Public PicPage(5) As Panel

    Public MnuDsp(5) As ToolStripMenuItem
    Public MnuRefThick(5) As ToolStripMenuItem
    Public MnuThick(5) As ToolStripMenuItem

    Public OptItem(2) As RadioButton

    ''' <summary>
    ''' Both icons are loaded as embedded resources found through this form's type, and both cursors
    ''' are built from the handles of these icon fields.
    ''' </summary>
    Private ico_mushi As New Icon(Me.GetType, "mushi.ico")
    Private ico_cursor As New Icon(Me.GetType, "moveCursor.ico")
    Private cur_mushi As New System.Windows.Forms.Cursor(ico_mushi.Handle)
    Private cur_cursor As New System.Windows.Forms.Cursor(ico_cursor.Handle)

    Private CmbGrpMsrItmIndex(2, 255) As Integer
    ''' <summary>
    ''' Each of the three rows of CmbGrpMsrItmIndex has its own counter, and each counter starts at
    ''' -1.
    ''' </summary>
    Private CmbGrpMsrItmIndexCount() As Integer = New Integer() {-1, -1, -1}

    ''' <summary>
    ''' 256 slots each, indexes 0 to 255, matching the second dimension of CmbGrpMsrItmIndex.
    ''' </summary>
    Public SldYOff(255) As Cls_SldYOff
    Public VScrValue(255) As Cls_VScrValue

    Public StyleGridWgdInfo(255) As Typ_StyleGridWgdInfo
    Private fStyleSettingNotRenew As Boolean = False          'スタイルセーブ中にスタイルの再設定を行わないためのフラグ

    Private fDragAndDropDisabled As Boolean = False

    Private RangeNow_multix As Double = 1

    ''' <summary>
    ''' Starts at -1, which is below every valid array index.
    ''' </summary>
    Private CurIndex As Short = -1

    Private TsPageDisp As Boolean = True
    Private m_SelectionBackColor As Color = SystemColors.Window
    Private m_SelectionForeColor As Color = SystemColors.ControlText
    Private fEndPage As Boolean = False
    Private pCmdMesCancel As Boolean = False
    Private pInTransmitting As Boolean = False
    Private pMeasure_Select As Boolean = True

    Public ModeA6Extention As Boolean = False


    Public Sub New()

        ' この呼び出しは、 Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' フォーム イニシャライザ処理を InitializeComponent() 呼び出しの後ろに追加してください。
        HScrCur(0) = _HScrCur_0
        ' These lines use the designer fields, so they must run after InitializeComponent, or the
        ' array would hold Nothing and AddHandler would fail.
        HScrCur(1) = _HScrCur_1

        Dim i As Integer

        For i = 0 To HScrCur.Length - 1

            AddHandler HScrCur(i).KeyDown, AddressOf HScrCur_KeyDown
            AddHandler HScrCur(i).ValueChanged, AddressOf HScrCur_ValueChanged       'トラックバーの値が変化した時(カーソルボタンによる場合)
            AddHandler HScrCur(i).Scroll, AddressOf HScrCur_Scroll

        Next i

        For i = 0 To ChkItem.Length - 1
            ChkItem(i) = New CheckBox
            AddHandler ChkItem(i).CheckStateChanged, AddressOf ChkItem_CheckStateChanged
        Next

        ' Slot 0 gets a new Panel that is not added to any container, while slots 1 to 5 reuse the
        ' designer panels.
        PicPage(0) = New Panel
        PicPage(1) = _PicPage_1
        PicPage(2) = _PicPage_2
        PicPage(3) = _PicPage_3
        PicPage(4) = _PicPage_4
        PicPage(5) = _PicPage_5

        For i = 0 To MnuDsp.Length - 1
            MnuDsp(i) = New ToolStripMenuItem
        Next i

        For i = 0 To MnuRefThick.Length - 1
            MnuRefThick(i) = New ToolStripMenuItem
        Next i

        For i = 0 To MnuThick.Length - 1
            MnuThick(i) = New ToolStripMenuItem
        Next i

        For i = 0 To OptItem.Length - 1
            OptItem(i) = New RadioButton
        Next i
        ' Creating this form also shows the main Welvarex form that it is parented to.
        MdiParent = My.Forms.Panaterm
        My.Forms.Panaterm.Show()

    End Sub

    'デフォルト設定初期ファイル
    Private ReadOnly Property m_OmakaseCondFile(ByVal index As Integer) As String
        Get
            Dim defPath As String

            ' The resource string is appended straight after the series folder, and the file name
            ' is appended without a separator. With index 2 and ModeA6Extention True, the path
            ' therefore ends in the resource text followed by Sumple_2.wgc6.
            Dim fileName As String = "ini\def\" & Glb0.GLB_SeriesMei & "\" & GLB15.rm.GetString("defFileLanguage").ToString()
            defPath = uty.UTY_AppDataFullPath(fileName)
            If ModeA6Extention Then
                defPath &= "Sumple_" & index.ToString & ".wgc6"
            Else
                defPath &= "Sumple_" & index.ToString & ".wgc5"
            End If
            Return defPath
        End Get
    End Property

    Private ReadOnly Property m_UserCondFile() As String
        Get
            Dim defPath As String

            If Glb0.GLB_SeriesMei = "MINAS-A5" Then

                Dim FileName As String = "ini\user.wgc5"
                defPath = uty.UTY_AppDataFullPath(FileName)

            Else
                If ModeA6Extention Then

                    Dim FileName As String = "ini\def\" & Glb0.GLB_SeriesMei & "\user.wgc6"
                    defPath = uty.UTY_AppDataFullPath(FileName)

                Else

                    Dim FileName As String = "ini\def\" & Glb0.GLB_SeriesMei & "\user.wgc5"
                    defPath = uty.UTY_AppDataFullPath(FileName)

                End If

            End If
            Return defPath
        End Get
    End Property

    'デフォルト設定初期ファイル(作業ファイル)
    Private ReadOnly Property m_OmakaseTempFile() As String
        Get
            Dim defPath As String
            Dim fileName As String = "ini\def\"
            defPath = uty.UTY_AppDataFullPath(fileName)
            ' The name is fixed as Temp.wgc5 directly under ini\def\, with no series folder and no
            ' switch on ModeA6Extention.
            defPath &= "Temp.wgc5"
            Return defPath
        End Get
    End Property

End Class
End Namespace
