' Sets up the block editor as an MDI child window and prepares its tabs, toolbar, help and working
' state when it loads. The constructor attaches the form to Panaterm and gives it a default size.
' The Load handler sets LoadFlg and StopFlg and locks the parent's menu, toolbar and form
' switching while it works, then releases them all at the end. EnabledCheckEditor copies the
' condition entry for the current program and block into the status fields, and those fields
' decide which tab pages remain.
Imports System.IO
Namespace Project1
Partial Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

#Region " WindowsFormsDesigner "

    Public WithEvents TimShowValidAfterBoot As System.Windows.Forms.Timer
#End Region

    'Status

    Private Count_BCE As Integer = 0
    ''' <summary>
    ''' These keep their defaults of 0 and False when no condition entry matches, so every tab they
    ''' guard is removed.
    ''' </summary>
    Private Count_PCE As Integer = 0
    Private Enabled_BP As Boolean = False
    Private Enabled_TC As Boolean = False
    Private Enabled_GP As Boolean = False

    'Data Input

    'Send
    Private SendEdit(1) As Integer      'Handle[0] to [1]
    Private SelectEditor As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Welvarex must already exist here, since it becomes the MDI parent and is shown before any
        ' sizing.
        MdiParent = Panaterm
        Panaterm.Show()
        Me.Width() = 930        'default
        Me.Height() = 575       'default
        ' Read after InitializeComponent, so frmName holds the caption set there.
        frmName = Me.Text
    End Sub

    Private Sub FrmBlockEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The user cannot switch forms or use the parent's menus until the flags are cleared at
        ' the end of this handler.
        LoadFlg = True
        StopFlg = True
        Panaterm.MainMenu1.Enabled = False
        Panaterm.ToolStrip1.Enabled = False
        SwitchingFormEnabled(False)

        Dim info As String
        Dim BaseFolder As String

        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)

        Me.Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

        Read.Image = ImageList1.Images.Item(1)
        Write.Image = ImageList1.Images.Item(1)
        Comment.Image = ImageList1.Images.Item(10)
        Recv.Image = ImageList1.Images.Item(5)
        Send.Image = ImageList1.Images.Item(0)
        Print.Image = ImageList1.Images.Item(4)
        tbExit.Image = ImageList1.Images.Item(8)
        EEP.Image = ImageList1.Images.Item(11)
        ScreenCap.Image = ImageList1.Images.Item(12)

        '++++++ 取付説明書 追加 2013/06/10
        BaseFolder = "help\" & GLB15.rm.GetString("defFileLanguage") & "BlockEditor.pdf"
        ' The PDF name starts with a language prefix from the resources; if the file is missing,
        ' help is switched off for this form.
        info = UTY_AppFullPath(BaseFolder)
        If System.IO.File.Exists(info) Then
            HelpProvider1.HelpNamespace = info
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ' The form counts as online whenever com.PTM is nonzero.
        If com.PTM <> 0 Then
            fOnline = True
        Else
            fOnline = False
        End If
        ' Tabs are pruned before the button and read-source updates run.
        Call EnabledCheckEditor()
        Call BtnEnabledChange()
        Call ReadFromChange()

        'Send
        SendEdit(0) = -1
        ' A value of -1 means no row or item is selected for sending yet.
        SendEdit(1) = -1
        SendRowE = -1
        SelectEditor = ""     'default
        SendDataOneBP = -1
        SendDataOneGP = -1
        SendRowT = -1
        SendRowC = -1

        'DataInput
        P_EditINListBCCount = -1
        P_EditINListPCCount = -1
        ' A count of -1 marks each list as empty even though ReDim leaves one slot.
        ReDim P_EditINListBC(0)
        ReDim P_EditINListPC(0)
        P_TaskINListCount = -1
        ReDim P_TaskINList(0)

        '---------------------------------------------------
        'Grid
        '---------------------------------------------------
        InitGridView()

        TimScrCap.Enabled = False

        SwitchingFormEnabled(True)
        StopFlg = False
        LoadFlg = False
        Panaterm.MainMenu1.Enabled = True
        Panaterm.ToolStrip1.Enabled = True
        'メニューのスクリーンショットは存在しないため削除 2022/09/21
        MenuScreen.Dispose()
        MnuInSatu.Dispose()
    End Sub

    Private Sub EnabledCheckEditor()
        ' Only the first entry matching both program and block is used.
        For Each p As BlockOpeCondition In GLB_BlockOpeCondition
            If GLB_BlockEditC.prg = p.value_prog And _
                GLB_BlockEditC.blk = p.value_block Then
                Count_BCE = p.step_block
                Count_PCE = p.step_prog
                Enabled_BP = p.en_editBP
                Enabled_TC = p.en_editTC
                Enabled_GP = p.en_editGP
                Exit For
            End If
        Next
        ' Or evaluates every test, and any zero removes the tab. For example, Count_BCE = 3 with
        ' GLB_BlockOpeCommandCount = 0 still removes the block edit tab.
        If Count_BCE = 0 Or GLB_GP_ParaCount = 0 Or GLB_BlockOpeCommandCount = 0 Then
            TabBlock.TabPages.Remove(TabPBlockEdit)
        End If
        If Count_PCE = 0 Or GLB_GP_ParaCount = 0 Or GLB_ProgramableCommandCount = 0 Then
            TabBlock.TabPages.Remove(TabPProgEdit)
        End If
        If Enabled_BP = False Or GLB_GP_ParaCount = 0 Then
            TabBlock.TabPages.Remove(TabPBlockPara)
        End If
        If Enabled_TC = False Or GLB_GP_ParaCount = 0 Or GLB_TaskOpeCommandCount = 0 Or GLB_CustomEnableListCount = 0 Or GLB_CustomParaListCount = 0 Then
            '挙動確認用のタブを削除
            TabBlock.TabPages.Remove(TabPCustom)
        End If
        If Enabled_GP = False Or GLB_GP_ParaCount = 0 Then
            TabBlock.TabPages.Remove(TabPGMEdit)
        End If
    End Sub
End Class
End Namespace
