' Lists the parameters whose values differ between the device copy and a comparison copy, then
' writes them to EEPROM. Exec fills the list and either shows this form modally or, when no row
' qualifies, acts at once. CmdOk_Click later writes, under "/初期化" first sending the checked rows
' through SendAll and CngPmtVal, then reads the parameters back through CheckPoint. Exec saves the
' option string and the column positions in fields, which the OK handler, SendAll and the Load
' sorter read later. The caller gets the outcome in GLB_OK: -1 after a successful write, 0 on
' failure or cancel, and 234 when there were no rows and no explicit write was asked for.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmOdsEEP
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Exec saves its option string here so that CmdOk_Click, which runs later from the dialog,
    ''' takes the same "/ALL", "/SYSTEM", "/USER" or "/GP" branch and the same "/初期化" handling.
    ''' </summary>
    Protected PVT_ExecOption As String
    ''' <summary>
    ''' Holds the assortment/no pairs that MakePara picked from the selected tree group.
    ''' Get_GLB_PrevUserData_Disp reads it only while pParaValid is True, because MakePara leaves
    ''' one blank element when no row qualifies.
    ''' </summary>
    Private pPara() As Glb0.Para
    Private pParaValid As Boolean
    ''' <summary>
    ''' Exec replaces these column indexes by counting columns as it adds them: numMain 3, numSub 4,
    ''' numBefore 6 and numAfter 7. SendAll reads the write value from column numAfter.
    ''' </summary>
    Dim numBefore As Integer = 0
    Protected numAfter As Integer = 0
    ''' <summary>
    ''' Passed to the GP read and send calls. Under "/USER" it chooses MSD_eeprom(3) over
    ''' MSD_eeprom(0) and decides whether CheckPoint also rereads axes 32 to 76.
    ''' </summary>
    Protected PVT_GPwriteFlg As Boolean = True
    Protected numMain As Integer = 3
    Protected numSub As Integer = 4
    ''' <summary>
    ''' One list row for a matching object entry: its main and sub index text, its name, and Index,
    ''' its position in GLB_GP_Para. Exec passes Index to UTY_ExchgDec and UTY_ExchgHex.
    ''' </summary>
    Private Structure ObjData
        Dim sMainI As String
        Dim sSubI As String
        Dim sName As String
        Dim Index As Integer
        Sub Initialize()
            sMainI = ""
            sSubI = ""
            sName = ""
            Index = 0
        End Sub
    End Structure
    ''' <summary>
    ''' Parameter groups. Exec maps each one to a range of keys, where a key is axis times 256 plus
    ''' parameter number.
    ''' </summary>
    Enum SetPara
        User = 0
        System = 1
        GP = 2
    End Enum
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Me.Font = AppFonts.MiddleFont(False)
        ListView1.Font = AppFonts.SmallFont(False)
    End Sub
    ''' <summary>
    ''' The flags in ExecOption are tested as substrings with InStr, so they combine, for example
    ''' "/初期化/選択分のみ/USER". ViewSet chooses how values are shown. ViewType 1 shows the assortment and
    ''' no columns; any other value shows the main and sub index columns.
    ''' </summary>
    Sub Exec(ByVal ExecOption As String, ByVal ViewSet As Integer, ByVal ViewType As Integer)
        Dim i, j As Integer
        Dim ChnCaption As String
        ' While the TimFrmEEPDisable timer is running, the call returns at once and leaves GLB_OK
        ' unchanged. The OK and Cancel handlers start that timer after closing the form.
        If Panaterm.TimFrmEEPDisable.Enabled = True Then Exit Sub
        ' GLB_OK starts at 0, so every early exit below reports failure.
        GLB_OK = 0
        PVT_ExecOption = ExecOption

        Dim axis_no, ParaID As Integer, ParaSub As Integer, ParaAtr As Integer
        Dim uChk As Boolean = False
        If Not msd_cmd.MSD_check(uChk, ("通信エラー")) Then
            GLB_OK = 0
            Me.Close()
            Exit Sub
        End If

        Me.ListView1.Columns.Clear()
        ' The flag column is always added, with zero width when "/初期化" is absent. This keeps axis
        ' and parameter at SubItems(1) and (2), which SendAll relies on.
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeFlag").ToString, CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Center)
            Me.ListView1.CheckBoxes = True
        Else
            Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeFlag").ToString, CInt(ListView1.Width / 32 * 0), HorizontalAlignment.Center)
            Me.ListView1.CheckBoxes = False
        End If

        Dim WidthCtrl As Integer
        Dim WidthName As Integer
        Dim sName As String
        ' Only one column pair gets a width. For a 640-pixel list, 640 / 32 * 3 + 5 = 65 pixels
        ' goes to assortment/no when ViewType is 1, and to main/sub index otherwise.
        Select Case ViewType
            Case 1
                WidthCtrl = ListView1.Width / 32 * 3 + 5
                WidthName = 0
                Me.Label1.Text = GLB15.rm.GetString("FrmOdsEEP_Label1_Parameter")
                sName = GLB15.rm.GetString("FrmPara_FrmPara_NameHeader")
            Case Else
                WidthCtrl = 0
                WidthName = ListView1.Width / 32 * 3 + 5
                sName = "Object Name"
        End Select

        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_AssortmentHeader"), WidthCtrl, HorizontalAlignment.Center)
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_NoHeader"), WidthCtrl, HorizontalAlignment.Center)
        Me.ListView1.Columns.Add("Main Index", WidthName, HorizontalAlignment.Center)
        numMain = ListView1.Columns.Count - 1
        Me.ListView1.Columns.Add("Sub Index", WidthName, HorizontalAlignment.Center)
        numSub = ListView1.Columns.Count - 1

        ' The name column is 12/32 of the width when the 4/32 checkbox column is visible, and
        ' 16/32 when it is not.
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            Me.ListView1.Columns.Add(sName, CInt(ListView1.Width / 32 * 12), HorizontalAlignment.Left)
        Else
            Me.ListView1.Columns.Add(sName, CInt(ListView1.Width / 32 * 16), HorizontalAlignment.Left)
        End If

        Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeBefore").ToString, CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Left)
        numBefore = ListView1.Columns.Count - 1
        Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeAfter").ToString, CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Left)
        numAfter = ListView1.Columns.Count - 1

        Me.ListView1.View = View.Details

        Me.ListView1.Items.Clear()
        ' Each key splits into axis (key \ 256) and parameter (key Mod 256). User keys 0 to 4095
        ' cover axes 0 to 15, system keys 4096 to 8191 cover axes 16 to 31, and GP keys 8192 to
        ' 19711 cover axes 32 to 76. These are the axis ranges CheckPoint rereads.
        Dim user_key_from As Integer = 0
        Dim user_key_to As Integer = 4095
        Dim system_key_from As Integer = 4096
        Dim system_key_to As Integer = 8191
        Dim GP_key_from As Integer = 8192
        Dim GP_key_to As Integer = 19711
        Dim SetList As New List(Of SetPara)
        ' "/ALL" is tested first, and both "/SYSTEM" and "/USER" also include the GP range. With
        ' none of these flags, SetList stays empty, no rows are made, and Exec goes to the
        ' no-change branch.
        If VB.InStr(ExecOption, "/ALL") <> 0 Then
            SetList.Add(SetPara.User)
            SetList.Add(SetPara.System)
            SetList.Add(SetPara.GP)
        ElseIf VB.InStr(ExecOption, "/SYSTEM") <> 0 Then
            SetList.Add(SetPara.System)
            SetList.Add(SetPara.GP)
            PVT_GPwriteFlg = True
        ElseIf VB.InStr(ExecOption, "/USER") <> 0 Then
            SetList.Add(SetPara.User)
            SetList.Add(SetPara.GP)
        ElseIf VB.InStr(ExecOption, "/GP") <> 0 Then
            SetList.Add(SetPara.GP)
        End If

        ' Under "/初期化", Get_GLB_PrevUserData compares against GLB_UserDataParallel. Every slot is
        ' set to -1 before MSDA_RecvUserDefPara is called with 0 and 15, and a failed receive
        ' closes the form with GLB_OK 0.
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            For ax As Integer = 0 To 76
                For pr As Integer = 0 To 256
                    GLB_UserDataParallel(ax, pr) = -1
                Next
            Next
            Dim upg As Short = 0
            Dim ndp As Short = 15
            If MSDA_cmd.MSDA_RecvUserDefPara(upg, ndp) = False Then
                GLB_OK = 0
                Me.Close()
                Exit Sub
            End If
            ' pPara must be built before the key loop, because Get_GLB_PrevUserData_Disp filters
            ' each key against it.
            If VB.InStr(ExecOption, "/選択分のみ") <> 0 Then
                MakePara()
            End If
        End If

        Dim newElement1 As New ListViewItem
        Dim listCount As Integer = 0
        Dim sSub As Integer
        Dim msg As String
        Dim ObjList As New List(Of ObjData)
        For ListIndex As Integer = 0 To SetList.Count - 1
            Dim mainWork As SetPara = SetList.Item(ListIndex)
            Select Case mainWork
                Case SetPara.User
                    ParaID = user_key_from
                    ParaAtr = user_key_to
                Case SetPara.System
                    ParaID = system_key_from
                    ParaAtr = system_key_to
                Case SetPara.GP
                    ParaID = GP_key_from
                    ParaAtr = GP_key_to
                Case Else
                    Continue For
            End Select
            ' A key produces rows only if it passes three tests in turn: the display filter, a
            ' difference between the current and comparison values, and at least one EEP object
            ' entry. ObjList is cleared for each key, so entries never carry over between keys.
            For paraKey As Integer = ParaID To ParaAtr
                axis_no = paraKey \ 256
                ParaSub = paraKey Mod 256
                Dim ObjAttrib As Integer = 256
                ObjList.Clear()
                If Get_GLB_PrevUserData_Disp(GLB_axis_no, axis_no, ParaSub, ExecOption) Then
                    If GLB_user_data(axis_no, ParaSub) <> Get_GLB_PrevUserData(GLB_axis_no, axis_no, ParaSub, ExecOption) Then
                        If Get_ObjctIndex(axis_no, ParaSub, ObjAttrib, ObjList) Then
                            Dim formerWork As Integer, laterWork As Integer
                            Dim c As Integer
                            ' Under "/初期化" the two sides swap: "before" shows the current device
                            ' value and "after" shows the comparison value. SendAll writes the
                            ' "after" column, so it sends the comparison value to the device.
                            If VB.InStr(ExecOption, "/初期化") <> 0 Then
                                formerWork = GLB_user_data(axis_no, ParaSub)
                                laterWork = Get_GLB_PrevUserData(GLB_axis_no, axis_no, ParaSub, ExecOption)
                            Else
                                formerWork = Get_GLB_PrevUserData(GLB_axis_no, axis_no, ParaSub, ExecOption)
                                laterWork = GLB_user_data(axis_no, ParaSub)
                            End If
                            Dim numFmt As String = "#0"
                            If IsNumeric(GLB_ParaMenu(axis_no, ParaSub).DecimalPlaces) Then
                                c = GLB_ParaMenu(axis_no, ParaSub).DecimalPlaces
                                numFmt = numFmt & "."
                                numFmt = numFmt.PadRight(c + 3, "0")
                            Else
                                If InStr(GLB_ParaMenu(axis_no, ParaSub).IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                                    'DecimalPlacesに小数点以下の桁数が設定されていなかったら、IncreaseValueから推定する
                                    c = GLB_ParaMenu(axis_no, ParaSub).IncreaseValue.Length - InStr(GLB_ParaMenu(axis_no, ParaSub).IncreaseValue, GLB15.DecimalSeparator)
                                    numFmt = numFmt & "."
                                    numFmt = numFmt.PadRight(c + 3, "0")
                                End If
                            End If

                            If InStr(GLB_ParaMenu(axis_no, ParaSub).IncreaseValue, GLB15.DecimalSeparator) > 0 OrElse IsNumeric(GLB_ParaMenu(axis_no, ParaSub).IncreaseValue) Then
                                Dim increaseValue As Double = CDbl(GLB_ParaMenu(axis_no, ParaSub).IncreaseValue)
                            End If

                            ' Each matching object entry gets its own row, even when several
                            ' entries share a key. For example, key 8195 shows axis "32" and
                            ' number "003".
                            For sSub = 0 To ObjList.Count - 1
                                newElement1 = Me.ListView1.Items.Add("")
                                If VB.InStr(ExecOption, "/初期化") <> 0 Then
                                    newElement1.Checked = True
                                End If
                                newElement1.SubItems.Add(VB.Format(axis_no, "00"))
                                newElement1.SubItems.Add(VB.Format(ParaSub, "000"))
                                newElement1.SubItems.Add(ObjList(sSub).sMainI)
                                newElement1.SubItems.Add(ObjList(sSub).sSubI)
                                newElement1.SubItems.Add(ObjList(sSub).sName)
                                ' ViewSet 1 shows decimal text and ViewSet 0 or 2 shows hex text,
                                ' both converted with the entry's GLB_GP_Para index. Any other
                                ' ViewSet shows the plain integer.
                                Select Case ViewSet
                                    Case 1
                                        msg = UTY_ExchgDec(formerWork.ToString, ObjList(sSub).Index)
                                        ChnCaption = (UTY_ExchgDec(laterWork.ToString, ObjList(sSub).Index))
                                    Case 0, 2
                                        msg = UTY_ExchgHex(formerWork.ToString, ObjList(sSub).Index, True)
                                        ChnCaption = UTY_ExchgHex(laterWork.ToString, ObjList(sSub).Index, True)
                                    Case Else
                                        msg = VB.Format(formerWork, "0")
                                        ChnCaption = VB.Format(laterWork, "0")
                                End Select
                                newElement1.SubItems.Add(msg)
                                newElement1.SubItems.Add(ChnCaption)
                                listCount += 1
                            Next sSub
                        End If
                    End If
                End If
            Next paraKey
        Next
        ' ComResume is cleared here and read again after the confirmation prompt and in
        ' CmdOk_Click. A True value at either point stops the write and shows a resume error
        ' message.
        COM.ComResume = False
        ' When rows exist, the modal dialog runs and the button handlers set GLB_OK. Otherwise
        ' "/明示的に書込" asks for confirmation and writes without showing the list; without that flag,
        ' GLB_OK becomes 234.
        If listCount <> 0 Then
            Me.ListView1.Visible = True
            Me.ShowDialog()
        Else
            If VB.InStr(ExecOption, "/明示的に書込") <> 0 Then
                If UTY_Sure(GLB15.rm.GetString("FrmEEP_FrmEEP_Exec_NoChange"), "よろしいですか？") Then
                    If COM.ComResume = True Then
                        If GLB_CommType = EnumCommType.usewifi Then
                            MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                        Else
                            MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                        End If
                        GLB_OK = 0
                    Else
                        ' The list is empty here, so SendAll has nothing to send even under
                        ' "/初期化". Only the EEPROM write and the reread run.
                        CmdOk_Click(CmdOK, New System.EventArgs)
                    End If
                Else
                    GLB_OK = 0
                End If
            Else
                GLB_OK = 234
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Gives the value each key is compared against. Under "/初期化" it ignores axis_no and reads
    ''' GLB_UserDataParallel(ParaX, ParaY); otherwise it reads the GLB_PrevUserData snapshot kept
    ''' for axis_no, which Exec passes as GLB_axis_no.
    ''' </summary>
    Protected Function Get_GLB_PrevUserData(ByVal axis_no As Integer, ByVal ParaX As Integer, ByVal ParaY As Integer, Optional ByVal ExecOption As String = "") As Integer
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            Get_GLB_PrevUserData = GLB_UserDataParallel(ParaX, ParaY)
        Else
            Get_GLB_PrevUserData = GLB_PrevUserData(axis_no, ParaX, ParaY)
        End If
    End Function
    ''' <summary>
    ''' Scans every GLB_GP_Para entry and adds to sObj those whose Assort and No match, whose Attrib
    ''' lacks bit &amp;H100 and whose Eep is True. It returns True if at least one was added.
    ''' iAttrib ends as the Attrib of the last matching entry, whether or not that entry was added.
    ''' </summary>
    Private Function Get_ObjctIndex(ByVal iAssort As Integer, ByVal iNo As Integer, ByRef iAttrib As Integer, ByRef sObj As List(Of ObjData)) As Boolean
        Dim w_assort As Integer
        Dim w_no As Integer
        Dim b_eep As Boolean
        Dim b_return As Boolean = False
        For GP_ParaNo% = 0 To GLB_GP_ParaCount - 1
            With GLB_GP_Para(GP_ParaNo%)
                w_assort = .Assort
                w_no = .No
                If w_assort = iAssort And w_no = iNo Then
                    Dim w_Data As ObjData
                    w_Data = New ObjData
                    w_Data.Initialize()
                    w_Data.sMainI = .MainIndex
                    w_Data.sSubI = .SubIndex
                    w_Data.sName = .Name
                    w_Data.Index = GP_ParaNo%
                    iAttrib = .Attrib
                    b_eep = .Eep
                    'PMT_OBJECTフラグが立っている項目は 
                    'EEPの変更有無の調査対象外とする
                    If (iAttrib And &H100) = 0 Then 'PMT_OBJECT=256=&H100
                        If b_eep = True Then
                            b_return = True
                            sObj.Add(w_Data)
                        End If
                    End If
                End If
            End With
        Next GP_ParaNo%
        Return b_return
    End Function
    ''' <summary>
    ''' Returns True for every key except under "/初期化" together with "/選択分のみ". In that case only
    ''' keys listed in pPara pass, and none pass when pParaValid is False. For example, an entry
    ''' ("5", "10") lets ParaX 5 and ParaY 10 through; the comparison goes through CDbl, so "05"
    ''' would match too.
    ''' </summary>
    Protected Function Get_GLB_PrevUserData_Disp(ByVal axis_no As Integer, ByVal ParaX As Integer, ByVal ParaY As Integer, Optional ByVal ExecOption As String = "") As Boolean
        Dim bRv As Boolean = False      'セット済みの戻り値
        If VB.InStr(ExecOption, "/初期化") <> 0 Then    '初期化時(ELCH006_0026)は変更の有りだけを初期化
            If VB.InStr(ExecOption, "/選択分のみ") <> 0 Then
                'グループフレームのコントロール選択時(ELCH006_0026)は選択したコントロールを表示
                If pParaValid Then
                    For ix = LBound(pPara) To UBound(pPara)
                        If (ParaX = CDbl(pPara(ix).assortment)) And ParaY = CDbl(pPara(ix).no) Then
                            bRv = True
                            Exit For
                        End If
                    Next
                End If
            Else
                '選択すべきコントロールがない場合（ELCH006_0046）
                '全てを表示
                bRv = True
            End If
        Else
            '通常処理時（初期化以外の時）
            bRv = True
        End If
        Return bRv
    End Function
    ''' <summary>
    ''' Needs a selected node in FrmPara.trvFile. It reads GLB_SetItem for the theme chosen in
    ''' cmbTheme, using column Level + 1. For example, a level-0 node "Speed" found in rows 3 to 6,
    ''' with row 7 holding other text, gives nSttRow 3 and nEndRow 6.
    ''' </summary>
    Protected Sub MakePara()
        Dim CurrentNode As New TreeNode()  ' リストタグの全てのノード
        Dim nKind As Integer               ' FrmParaのツリービューのインデックス
        Dim w_name As String               ' 選択されているノードのテキスト
        Dim i As Integer, w_L As Integer
        Dim j As Integer, w_C As Integer
        Dim nSttRow As Integer = -1, nEndRow As Integer = -1
        Dim w_PrmLvl As Integer
        Dim w_doAdd As Boolean
        Dim SelectedNode As TreeNode
        nKind = FrmPara.cmbTheme.SelectedIndex
        SelectedNode = FrmPara.trvFile.SelectedNode
        w_PrmLvl = SelectedNode.Level
        w_name = SelectedNode.Text

        For i = 0 To GLB_SetItemYCount
            If GLB_SetItem(nKind, w_PrmLvl + 1, i) = w_name Then
                nSttRow = i
                Exit For
            End If
        Next i
        ' With no row matching, the scan starts at row 0. With no later row differing, it runs to
        ' GLB_SetItemYCount.
        If nSttRow = -1 Then
            nSttRow = 0
        End If
        For i = 0 To GLB_SetItemYCount
            If nSttRow < i Then
                If GLB_SetItem(nKind, w_PrmLvl + 1, i) <> w_name Then
                    nEndRow = i - 1
                    Exit For
                End If
            End If
        Next i
        If nEndRow = -1 Then
            nEndRow = GLB_SetItemYCount
        End If
        w_doAdd = False
        w_C = 0
        ' The array grows by one element for each accepted row, so when pParaValid ends True,
        ' UBound is the last real entry.
        ReDim pPara(w_C)
        For i = nSttRow To nEndRow
            ' Only "D" rows count. Columns 4 and 5 must both be numeric and lie within axis 0 to
            ' 76 and parameter 0 to 256, the bounds of GLB_UserDataParallel.
            Select Case GLB_SetItem(nKind, 0, i)
                Case "D" 'Data行
                    If IsNumeric(GLB_SetItem(nKind, 4, i)) And IsNumeric(GLB_SetItem(nKind, 5, i)) Then
                        Dim ax As Integer
                        Dim pr As Integer
                        ax = CInt(GLB_SetItem(nKind, 4, i))
                        pr = CInt(GLB_SetItem(nKind, 5, i))
                        If (ax >= 0 And ax <= 76 And pr >= 0 And pr <= 256) Then
                            ' Rows with attribute 8 are left out. CngPmtVal uses this same
                            ' attribute to choose system reads and writes over GP ones.
                            If PMT_ChkAtr(ax, pr, 8) = False Then
                                ReDim Preserve pPara(w_C)
                                pPara(w_C).assortment = CStr(ax)
                                pPara(w_C).no = CStr(pr)
                                w_C = w_C + 1
                                w_doAdd = True
                            End If
                        End If
                    End If
            End Select
        Next i
        pParaValid = w_doAdd
    End Sub
    ''' <summary>
    ''' Starting the timer after closing makes further Exec calls return at once while it runs.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        GLB_OK = 0
        Me.Close()
        Panaterm.TimFrmEEPDisable.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends the checked values only under "/初期化", then issues MSD_eeprom, then rereads. It closes
    ''' the form on success or on a resume error; after a failed EEPROM write it leaves the dialog
    ''' open so the user can retry.
    ''' </summary>
    Protected Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Dim uflg As Boolean
        Dim ax As Integer
        Dim pr As Integer
        ' Disabled so a second click cannot start another write while this one runs; it is enabled
        ' again when the click ends, so the dialog can write again.
        Me.CmdOK.Enabled = False
        ' A failed communication check keeps the dialog open and turns the button back on.
        If Not msd_cmd.MSD_check(uflg, ("通信エラー")) Then
            MsgBox(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEP").ToString)
            Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail").ToString)
            GLB_OK = 0
            Me.CmdOK.Enabled = True
            Exit Sub
        End If
        Dim sts As Boolean
        If COM.ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
            End If
            GLB_OK = 0
        Else
            ' COM_Lock(16) and COM_UnLock(16) surround all the sends and the EEPROM write, and
            ' every branch reaches the unlock. If no flag matches, sts stays False and the dialog
            ' stays open with GLB_OK 0.
            Call COM_Lock(16)
            If VB.InStr(PVT_ExecOption, "/ALL") <> 0 Then
                ' The checked values must reach the device before MSD_eeprom stores them, so
                ' SendAll runs first.
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPSU").ToString)
                ' Each flag uses its own MSD_eeprom code: "/ALL" 4, "/SYSTEM" 1, "/USER" 3 or 0,
                ' and "/GP" 2. The "/強制設定" order passed to CheckPoint lacks "/未だなら読む", so the
                ' reread always runs.
                sts = msd_cmd.MSD_eeprom(4)
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPSU").ToString)
                    CheckPoint("/強制設定/ALL", True)
                End If
            ElseIf VB.InStr(PVT_ExecOption, "/SYSTEM") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPS").ToString)
                sts = msd_cmd.MSD_eeprom(1)
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPS").ToString)
                    CheckPoint("/強制設定/SYSTEM", True)
                End If
            ElseIf VB.InStr(PVT_ExecOption, "/USER") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP").ToString)
                If PVT_GPwriteFlg = True Then
                    sts = msd_cmd.MSD_eeprom(3)
                Else
                    sts = msd_cmd.MSD_eeprom(0)
                End If
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP").ToString)
                    CheckPoint("/強制設定/USER", PVT_GPwriteFlg)
                End If
            ElseIf VB.InStr(PVT_ExecOption, "/GP") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP").ToString)
                sts = msd_cmd.MSD_eeprom(2)
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP").ToString)
                    CheckPoint("/強制設定/GP", True)
                End If
            End If
            Call COM_UnLock(16)
            ' On success GLB_OK becomes -1 and the form closes below. On failure the method
            ' returns early and leaves the dialog open.
            If sts = True Then
                GLB_OK = -1
            Else
                Me.CmdOK.Enabled = True
                GLB_OK = 0
                Exit Sub
            End If
        End If
        Me.CmdOK.Enabled = True
        Me.Close()
        Panaterm.TimFrmEEPDisable.Enabled = True
    End Sub
    ''' <summary>
    ''' Skips only when Order contains "/未だなら読む" and the snapshot for GLB_axis_no is already valid.
    ''' Otherwise it rereads user axes 0 to 15, system axes 16 to 31, GP axes 32 to 76, or a mix of
    ''' these chosen by the flag, and sets the matching sync flags.
    ''' </summary>
    Public Sub CheckPoint(ByRef Order As String, ByVal GPwriteFlg As Boolean)
        If VB.InStr(Order, "/未だなら読む") = 0 OrElse GLB_PrevUserDataValid(GLB_axis_no) = False Then
            GLB_PrevUserDataValid(GLB_axis_no) = True
            Dim uflg As Boolean
            If msd_cmd.MSD_check(uflg, ("通信エラー")) = True Then
                If VB.InStr(Order, "/ALL") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvUserParaData(0, 15, GLB_axis_no)
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(16, 31, GLB_axis_no)
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                    GLB_ParaSync = True
                    GLB_ParaSyncSys = True
                ElseIf VB.InStr(Order, "/SYSTEM") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(16, 31, GLB_axis_no)
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                    GLB_ParaSyncSys = True
                ElseIf VB.InStr(Order, "/USER") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvUserParaData(0, 15, GLB_axis_no)
                    ' Under "/USER", the GP range is reread only when GPwriteFlg is True, which
                    ' matches the choice of MSD_eeprom(3) over MSD_eeprom(0).
                    If GPwriteFlg = True Then
                        Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                        GLB_ParaSyncSys = True
                    End If
                    GLB_ParaSync = True
                ElseIf VB.InStr(Order, "/GP") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                    GLB_ParaSyncSys = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When checkboxes are shown, only checked rows are sent; otherwise every row is sent. Axis and
    ''' parameter come from SubItems(1) and (2), and the value comes from column numAfter.
    ''' </summary>
    Private Sub SendAll()
        For ListIndex As Integer = 0 To ListView1.Items.Count - 1
            Dim newElement As New ListViewItem
            newElement = ListView1.Items(ListIndex)
            Dim w_doCng As Boolean
            If ListView1.CheckBoxes = True Then
                If newElement.Checked = True Then
                    w_doCng = True
                Else
                    w_doCng = False
                End If
            Else
                w_doCng = True
            End If
            If w_doCng = True Then
                CngPmtVal(CInt(newElement.SubItems(1).Text), CInt(newElement.SubItems(2).Text), CInt(newElement.SubItems(numAfter).Text))
            End If
        Next ListIndex
    End Sub
    ''' <summary>
    ''' Axis and parameter are masked to their low 8 bits, so 300 becomes 44. The parameter is first
    ''' read from the device, by the system path if it has attribute 8 and by the GP path otherwise.
    ''' A failed read shows the fail status and stops.
    ''' </summary>
    Private Sub CngPmtVal(ByVal pag As Integer, ByVal Cur As Integer, ByVal V As Integer)
        Dim ax As Short = CShort(pag And 255)
        Dim pr As Short = CShort(Cur And 255)
        Dim uflg As Boolean
        If (V > Integer.MaxValue) Then V = Integer.MaxValue
        If (V < Integer.MinValue) Then V = Integer.MinValue

        If PMT_ChkAtr(ax, pr, 8) Then
            If Not MSDA_cmd.MSDA_RecvOneSysPara(ax, pr) Then  ' ｴﾗｰ(ﾊﾟﾗﾒｰﾀ読込み ｴﾗｰﾒｯｾｰｼﾞ) ?
                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                Exit Sub
            End If
        ElseIf Not MSDA_cmd.MSDA_RecvOneGpPara(ax, pr, PVT_GPwriteFlg) Then  ' ｴﾗｰ?
            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
            Exit Sub
        End If
        ' When the value already matches V, nothing is sent.
        If GLB_user_data(ax, pr) = V Then
        Else
            Dim OldV As Integer = GLB_user_data(ax, pr)
            ' A parameter for which PMT_ChkAtr reports attribute 384 (256 plus 128) is never
            ' changed here.
            If Not PMT_ChkAtr(ax, pr, 384) Then
                If PMT_ChkAtr(ax, pr, 8) Then
                    ' System parameters are changed only when GLB_UserLevel is 2 or higher; below
                    ' that the call quietly does nothing.
                    If GLB_UserLevel >= 2 Then
                        Void = PMT_SetValue(ax, pr, V)
                        ' The device is written only when the parameters come from the driver and
                        ' COM.GLB_Port is set. A failed check or send restores OldV in
                        ' GLB_user_data, so the local copy stays in step with the device.
                        If GLB_ParaSource = EnumParaSource.psdriver Then
                            If COM.GLB_Port Then
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                                uflg = True
                                If Not msd_cmd.MSD_check(uflg, GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) Then
                                    GLB_user_data(ax, pr) = OldV
                                    working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                    Exit Sub
                                End If
                                If Not MSDA_cmd.MSDA_SendOneSysPara(ax, pr) Then
                                    GLB_user_data(ax, pr) = OldV
                                    working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                    Exit Sub
                                End If
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                                ' The parameter is read back after the send to refresh the local
                                ' copy; the result of this read is not checked.
                                MSDA_cmd.MSDA_RecvOneSysPara(ax, pr)
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
                            End If
                        Else
                            ' When the parameters do not come from the driver, the value changes
                            ' only locally, and clearing the sync flag marks the system data as
                            ' out of step.
                            GLB_ParaSyncSys = False
                        End If
                    End If
                Else
                    Void = PMT_SetValue(ax, pr, V)
                    If GLB_ParaSource = EnumParaSource.psdriver Then
                        If COM.GLB_Port Then
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                            uflg = True
                            If Not msd_cmd.MSD_check(uflg, GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) Then
                                GLB_user_data(ax, pr) = OldV
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                Exit Sub
                            End If

                            If Not MSDA_cmd.MSDA_SendOneGpPara(ax, pr, PVT_GPwriteFlg) Then
                                GLB_user_data(ax, pr) = OldV
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                Exit Sub
                            End If
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                            MSDA_cmd.MSDA_RecvOneGpPara(ax, pr, PVT_GPwriteFlg)
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
                        End If
                    Else
                        ' Same as the system case: a local-only change of GP or user data clears
                        ' GLB_ParaSync.
                        GLB_ParaSync = False
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows msg in the status bar unless it is empty. SW chooses the wait cursor or the default
    ''' one.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub FrmEEP_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' The tooltip is suppressed for disabled controls. If the associated window is not a Control,
    ''' the cast fails, the exception is swallowed, and the tooltip shows normally.
    ''' </summary>
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            '参照してるウィンドウを調べ、適切に表示を行うか判断
            If CType(e.AssociatedWindow, Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Load runs when Exec calls ShowDialog, so numSub and numMain already hold the column
    ''' positions Exec counted.
    ''' </summary>
    Private Sub FrmEEP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) = True Then
            Me.AutoScroll = True
        End If
        With ListView1
            ' The second assignment replaces the first, so the sorter that stays in effect
            ' compares column numMain.
            .ListViewItemSorter = New ListViewItemCompDefUp(numSub, True)
            .ListViewItemSorter = New ListViewItemCompDefUp(numMain, True)
        End With
    End Sub

End Class
End Namespace
