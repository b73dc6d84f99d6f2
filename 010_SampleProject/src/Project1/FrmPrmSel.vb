' Shows a modal picker for files whose extensions are built from three-letter codes, and returns
' the chosen full path, or "" when nothing is picked. Exec works out the start folder and drive,
' then blocks in ShowDialog while one-shot timers do the work. TimInit selects the drive and
' builds the columns, then enables FolderSearch and TimSearch. FolderSearch rebuilds the folder
' tree for TreeViewPath, and TimSearch scans that folder through AddFiles into PVT_FList and
' ListView1. A folder double-click or a drive change only sets TreeViewPath and re-enables both
' timers. PVT_FList keeps every accepted file, so toggling cbxAllDisplay can refilter the list
' without reading the files again.
Imports System.IO
Namespace Project1
Friend Class FrmPrmSel
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' GetMODEL and GetCOMMENT fill PVT_Model, PVT_Kisyu and PVT_Comment, and AddFiles reads them
  ''' straight after checking each file. PVT_OrgDrive and PVT_OrgPath keep the start location, which
  ''' is restored when a drive change fails.
  ''' </summary>
  Private PVT_Model As String, PVT_Kisyu As String, PVT_FileName As String, PVT_Comment As String, PVT_OrgDrive As String, PVT_OrgPath As String
  ''' <summary>
  ''' Counts the rows shown in ListView1, not the files found, so hidden rows don't count.
  ''' CmdOk_Click closes with an empty result when this is zero.
  ''' </summary>
  Private PVT_ItemCnt As Short
  Private PVT_Path As String
  Private PVT_Extention As String
  Private PVT_FileType As String                   'ファイルの種類
  Dim PVT_DefaultPathType As Integer               'デフォルトサーチディレクトリタイプ
  ''' <summary>
  ''' Holds one five-element row per accepted file: name, UTY_AstToNul(PVT_Kisyu), last write time,
  ''' comment and model. Index 4 is the key the display filter tests. The list is created in Load,
  ''' which must run before any AddFiles.
  ''' </summary>
  Dim PVT_FList As List(Of String())
  Dim LoadFlg As Boolean = False
  ''' <summary>
  ''' StopFlg is True while a rescan is pending, and it blocks the cbxAllDisplay refilter. Whichever
  ''' search timer finishes first clears it.
  ''' </summary>
  Dim StopFlg As Boolean
  ''' <summary>
  ''' TreeViewPath is the current folder. Both search timers read it, OK builds the result from it,
  ''' and FolderSearch compares it with TreeNode.FullPath strings.
  ''' </summary>
  Public TreeViewPath As String = ""
  ''' <summary>
  ''' Remembers the last drive handled, so choosing the same drive again doesn't start a rescan.
  ''' </summary>
  Private Old_ComboBoxValue As String = ""
  ''' <summary>
  ''' Holds the two-character drive of GLB_CopyMyDocuPath. Choosing that drive opens the documents
  ''' folder instead of the drive root.
  ''' </summary>
  Private Drive_MyDocument As String = ""
  Public Sub New()
    MyBase.New()
    'この呼び出しはデザイナーで必要です。
    InitializeComponent()

    ' With "\" as the separator, a node's FullPath reads like a Windows path, for example
    ' "C:\Data". FolderSearch matches that against TreeViewPath, and AddNode passes it to
    ' DirectoryInfo.
    Dir1.PathSeparator = "\"      '区切文字を設定
    Dir1.Indent = 0
    Dir1.ShowRootLines = False
    Me.Font = AppFonts.MiddleFont(False)


  End Sub

  ''' <summary>
  ''' Exec returns "" when UTY_ResourceIsShortForFileDialog reports a shortage, when the user
  ''' cancels, or when no file is chosen. Path is the key used with FIL_GetDirForFilter here and
  ''' with FIL_SetDirForFilter on OK. Extention may pack several three-letter codes. A DefaultPath
  ''' outside the three cases leaves PVT_OrgPath as it was.
  ''' </summary>
  Public Function Exec(Optional ByRef Path As String = "prm", Optional ByRef Extention As String = "prm", Optional ByRef FileType As String = "パラメータファイル", Optional ByRef DefaultPath As PrmSelDefault = PrmSelDefault.MyDocu) As String
    If UTY_ResourceIsShortForFileDialog() Then
      Return ""
    End If

    PVT_Path = Path
    PVT_Extention = Extention
    ' Only the default Japanese label is swapped for the string from rm; any other label from the
    ' caller is used as given.
    If FileType = "パラメータファイル" Then '関数呼び出しもと
      PVT_FileType = rm.GetString("FrmPrmSel_FrmPrmSel_Exec_FileType").ToString
    Else
      PVT_FileType = FileType
    End If
    Select Case DefaultPath               'デフォルトサーチディレクトリ
      Case PrmSelDefault.MyDocu '現行>>My Document
        ' The chosen base folder goes in with the Path key, and whatever FIL_GetDirForFilter
        ' returns becomes the start folder.
        PVT_OrgPath = Fil.FIL_GetDirForFilter(Path, UTY_MyDocuFullPath(Path))
      Case PrmSelDefault.AppData '現行>>AppDataのFullPathを返す
        PVT_OrgPath = Fil.FIL_GetDirForFilter(Path, UTY_AppDataFullPath(Path))
      Case PrmSelDefault.App
        PVT_OrgPath = Fil.FIL_GetDirForFilter(Path, UTY_AppFullPath(Path))
    End Select
    ' Keeps the first two characters, so "C:\Users\x" gives "C:", the same form Load puts into
    ' Drive1.
    PVT_OrgDrive = Strings.Left(PVT_OrgPath, 2)
    Drive_MyDocument = Strings.Left(GLB_CopyMyDocuPath, 2)
    ' Cleared first, so closing the dialog any way other than OK with a selection returns "".
    PVT_FileName = ""                     '戻値初期化

    ' Each tooltip text has %FILE% replaced by the file-type label.
    ToolTip1.SetToolTip(CmdOk, Replace(rm.GetString("FrmPrmSel_FrmPrmSel_Exec_design").ToString, "%FILE%", PVT_FileType))
    ToolTip1.SetToolTip(CmdCancel, Replace(rm.GetString("FrmPrmSel_FrmPrmSel_Exec_Cancel").ToString, "%FILE%", PVT_FileType))
    ToolTip1.SetToolTip(Dir1, Replace(rm.GetString("FrmPrmSel_FrmPrmSel_Exec_Dir").ToString, "%FILE%", PVT_FileType))
    ToolTip1.SetToolTip(Drive1, Replace(rm.GetString("FrmPrmSel_FrmPrmSel_Exec_Drive").ToString, "%FILE%", PVT_FileType))

    '======================================================================
    'フォームの表示
    Me.ShowDialog()
    '======================================================================

    Exec = PVT_FileName                 '戻値

  End Function


  ''' <summary>
  ''' TimInit runs once because it disables itself first. Under On Error Resume Next, any error
  ''' while selecting the original drive makes it fall back to the documents folder for PVT_Path.
  ''' </summary>
  Private Sub TimInit_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimInit.Tick

    Dim Counter As Integer, Idx As Integer
    Call UTY_FilLog("TimInit_Timer:ENTER", "FilLog.txt")
    TimInit.Enabled = False
    Text = PVT_FileType & rm.GetString("FrmPrmSel_FrmPrmSel_TimInit_Tick_Select").ToString
    On Error Resume Next
    Call Me.Refresh()
    For Idx = 0 To Drive1.Items.Count - 1
      If Drive1.Items(Idx).ToString = PVT_OrgDrive Then
        Drive1.SelectedItem = PVT_OrgDrive
      End If
    Next
    TreeViewPath = PVT_OrgPath
    ' This fallback runs when selecting the drive or assigning TreeViewPath raised an error. It
    ' recomputes both the path and the drive and selects that drive instead.
    If Err.Number Then
      PVT_OrgPath = UTY_MyDocuFullPath(PVT_Path)
      PVT_OrgDrive = Strings.Left(PVT_OrgPath, 2)
      For Idx = 0 To Drive1.Items.Count - 1
        If Drive1.Items(Idx).ToString = PVT_OrgDrive Then
          Drive1.SelectedItem = PVT_OrgDrive
        End If
      Next
      TreeViewPath = PVT_OrgPath
    End If
    ListView1.View = View.Details
    ' Each column gets a quarter of the width; with width 800, three columns get 200. The model
    ' column is narrowed by the scrollbar and border widths so the four visible columns fit.
    Counter = ListView1.Width \ 4
    ListView1.Columns.Add(rm.GetString("FileName").ToString, Counter, HorizontalAlignment.Left)
    ListView1.Columns.Add(rm.GetString("ModelName").ToString, Counter - SystemInformation.VerticalScrollBarWidth - SystemInformation.Border3DSize.Width, HorizontalAlignment.Left)
    ListView1.Columns.Add(rm.GetString("UpdateDate").ToString, Counter, HorizontalAlignment.Left)
    ListView1.Columns.Add(rm.GetString("Comment").ToString, Counter, HorizontalAlignment.Left)
    ' A width of 0 hides the series-name column while its value stays in subitem 4.
    ListView1.Columns.Add(rm.GetString("FrmVersion_FrmVersion_SeriesMei").ToString, 0, HorizontalAlignment.Left)
    AddHandler ListView1.ColumnClick, AddressOf ColumnClick
    FolderSearch.Enabled = True
    TimSearch.Enabled = True
    ' Setting StopFlg blocks checkbox refiltering until a scan or tree rebuild has finished.
    StopFlg = True
    Call UTY_FilLog("TimInit_Timer:EXIT", "FilLog.txt")
  End Sub


  ''' <summary>
  ''' Disables itself, so each enable gives exactly one rescan of TreeViewPath.
  ''' </summary>
  Private Sub TimSearch_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimSearch.Tick
    Call UTY_FilLog("TimSearch_Timer:Enter", "FilLog.txt")
    TimSearch.Enabled = False
    Cursor.Current = Cursors.WaitCursor
    Panaterm.UpdStat(Replace(rm.GetString("FrmPrmSel_FrmPrmSel_TimSearch_Tick_Search").ToString, "%FILE%", PVT_FileType))
    ' Sorting is turned off so rows appear in scan order. A header click later sets the sort order
    ' and comparer again.
    ListView1.Sorting = System.Windows.Forms.SortOrder.None
    LstFile.Items.Clear()
    ListView1.Items.Clear()       'Listビュー情報削除
    ListView1.Refresh()

    Call UTY_FilLog("TimSearch_Timer:LstFile.Clear DONE", "FilLog.txt")
    Call AddFiles(PVT_Extention)   'ファイル検索処理呼び出し
    Call UTY_FilLog("TimSearch_Timer:AddFiles DONE", "FilLog.txt")

    ListView1.Refresh()           'Listビュー更新(Default選択)
    Cursor.Current = Cursors.Default
    StopFlg = False

  End Sub
  '
  'FolderSearch_Timer:フォルダー構成画面更新
  '
  Private Sub FolderSearch_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FolderSearch.Tick
    ' Rebuilds the whole tree as a chain from the drive down to TreeViewPath, selects the last
    ' node and adds its direct subfolders. For example, "C:\Data\Prm" gives C: > Data > Prm, with
    ' Prm selected.
    Dim MyTreeViewItem As TreeNode
    Call UTY_FilLog("FolderSearch_Timer:Enter", "FilLog.txt")
    FolderSearch.Enabled = False
    Cursor.Current = Cursors.WaitCursor
    Dir1.BeginUpdate()                'イベント描画を中止
    Dir1.Nodes.Clear()                'ノードをクリアする
    Call AddParentNode(Dir1.Nodes, TreeViewPath)
    For Each MyTreeViewItem In GetAllNodes(Dir1.Nodes)
      If MyTreeViewItem.FullPath = TreeViewPath Then
        Dir1.SelectedNode = MyTreeViewItem
        Dir1.Focus()
        Exit For
      End If
    Next
    ' Only one level of children is added. Going deeper needs a double-click, which rebuilds the
    ' tree around the new folder.
    Call AddNode(Dir1.SelectedNode)
    Dir1.SelectedNode.Expand()    'カレントディレクトリツリーを展開
    Dir1.EndUpdate()              'イベント描画を再開
    Dir1.Refresh()

    Cursor.Current = Cursors.Default
    StopFlg = False
    Call UTY_FilLog("FolderSearch_Timer:End", "FilLog.txt")
  End Sub

  '
  'Dir1_DblClick:ディレクトリが選択された時の処理
  '
  Private Sub Dir1_NodeMouseDoubleClick(ByVal eventSender As System.Object, ByVal EventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Dir1.NodeMouseDoubleClick
    Call UTY_FilLog("Dir1_NodeMouseDoubleClick:ENTER", "FilLog.txt")

    ' The timers are enabled before TreeViewPath changes. This is fine because their ticks can
    ' only run after this UI-thread handler returns.
    FolderSearch.Enabled = True
    TimSearch.Enabled = True
    StopFlg = True
    TreeViewPath = Dir1.SelectedNode.FullPath
    Call UTY_FilLog("Dir1_NodeMouseDoubleClick:EXIT", "FilLog.txt")
  End Sub

  Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged
    Dim Idx As Integer, ComboBoxValue As String

    'ドライブが変更された時の処理
    Try
      ComboBoxValue = CStr(Drive1.SelectedItem)
      ' Probes the chosen drive. Any exception from Dir lands in the Catch, which restores the
      ' original drive and path.
      Void = Dir(ComboBoxValue)                         'ドライブのチェック
      ' Nothing happens unless the value differs from the last drive handled.
      If Old_ComboBoxValue <> ComboBoxValue Then        'コンボボックス値が変わった時
        Old_ComboBoxValue = ComboBoxValue
        If ComboBoxValue = Drive_MyDocument Then        'MyDocumentメニュー Dir1.Patch値
          TreeViewPath = UTY_MyDocuFullPath(PVT_Path)
        Else
          TreeViewPath = ComboBoxValue
        End If
        FolderSearch.Enabled = True
        TimSearch.Enabled = True
        'リストビューの更新は、もう一度起動されるlistview_addでやる
      End If
    Catch ex As Exception
      ' Warns the user, then reselects PVT_OrgDrive, which raises this event again, and restores
      ' the start path.
      MsgBox(rm.GetString("FrmPrmSel_FrmPrmSel_Drive1_SelectedIndexChanged_Mes").ToString, , rm.GetString("FrmPrmSel_FrmPrmSel_Drive1_SelectedIndexChanged_Title").ToString)
      For Idx = 0 To Drive1.Items.Count - 1
        If Drive1.Items(Idx).ToString = PVT_OrgDrive Then
          Drive1.SelectedItem = PVT_OrgDrive
        End If
      Next
      TreeViewPath = PVT_OrgPath
    End Try
  End Sub

  ''' <summary>
  ''' Each three-character code in Exts plus "5" forms an extension. For example, "abcdef" searches
  ''' "*.abc5", then Mid gives "def" and the loop searches "*.def5", then stops because the length
  ''' is under 6. Codes starting with "wg" also search the "6" form when GLB_TrigAverageDisp is set
  ''' or GLB_SampleLimit is above 255. An Exts shorter than three characters throws in Substring,
  ''' and the Catch shows the message.
  ''' </summary>
  Private Sub AddFiles(ByVal Exts As String)
    'List view update
    ListView1.BeginUpdate()
    LstFile.BeginUpdate()
    Dim Extension As String
    Dim Counter As Integer
    Dim FCount As Integer      '更新ファイル数
    Dim Info As FileInfo
    Call UTY_FilLog("AddFiles:Enter", "FilLog.txt")
    PVT_ItemCnt = 0
    Panaterm.UpdPbar(1, 10)     'プログレスバー更新
    ' 指定したパスの下の特定の拡張子を持つファイルを検索する
    Dim FileList As New List(Of String)
    Try
      Do                                 ''Exts>3 は flt パラメータ対応。nzfltパラメータもいずれ対応
        Extension = Exts.Substring(0, 3) & "5"
        Call UTY_FilLog("AddFiles:Extention:" & Exts, "FilLog.txt")
        FileList.AddRange(Directory.GetFiles(TreeViewPath, "*." & Extension))
        'ExtensionにFrq/Limit:>255の時,003-006に変更.
        If Exts.Substring(0, 2) = "wg" Then   'Case FrqLimit>255
          If GLB_TrigAverageDisp = True Or GLB_SampleLimit > 255 Then
            Extension = Exts.Substring(0, 3) & "6"
            Call UTY_FilLog("AddFiles:Extention:" & Exts, "FilLog.txt")
            FileList.AddRange(Directory.GetFiles(TreeViewPath, "*." & Extension))
          End If
        End If
        If Exts.Length >= 6 Then
          Exts = Mid(Exts, 4)
        Else
          Exit Do
        End If
      Loop
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

    '取り込んだ時点で、同期ソフトVer.3のフォーマットに直す。なんだかんだ面倒なので・・・
    PVT_FList.Clear()       'リストのクリア
    ' For an empty list Counter is -1, so the loop is skipped and the list stays empty.
    Counter = FileList.Count - 1
    For FCount = 0 To Counter
      Panaterm.UpdPbar(FCount, Counter)     'プログレスバー更新
      'File Check
      If GetFileComment(FileList(FCount), PVT_Model, PVT_Kisyu, PVT_Comment) Then
        '2016/08/26 フォーマットの変更
        Call UTY_FilLog("AddFiles:File:" & FileList(FCount), "FilLog.txt")
        Dim FileData(4) As String
        FileData(0) = Path.GetFileName(FileList(FCount))
        FileData(1) = UTY_AstToNul(PVT_Kisyu)
        Info = My.Computer.FileSystem.GetFileInfo(FileList(FCount))
        ' "General Date" uses the current culture's short date and long time.
        FileData(2) = Format(Info.LastWriteTime, "General Date")
        FileData(3) = PVT_Comment
        FileData(4) = PVT_Model
        PVT_FList.Add(FileData)
        ' LstFile gets the full path of every accepted file, including ones the filter below keeps
        ' out of ListView1.
        LstFile.Items.Add(FileList(FCount))
        'ListView表示モードにより、表示して良いファイルで表示するかどうか？
        If cbxAllDisplay.Checked OrElse PVT_Model = "" OrElse PVT_Model = GLB_SeriesMei Then
          ' リストビューにリストアイテム追加
          Dim item As New ListViewItem()
          item.Text = FileData(0)        ' ファイル名
          item.SubItems.Add(FileData(1)) ' 機種(UTY_AstToNul(PVT_Kisyu))
          item.SubItems.Add(FileData(2)) 'ラストライトタイム
          item.SubItems.Add(FileData(3)) 'コメント
          item.SubItems.Add(FileData(4)) 'シリーズ名
          ListView1.Items.Add(item)
          PVT_ItemCnt += 1
        End If
      End If
    Next
    Panaterm.UpdPbar(10, 10)     'プログレスバー更新
    Call UTY_FilLog("AddFiles:Exit", "FilLog.txt")
    ListView1.EndUpdate()                 ' ビュー更新の再開
    LstFile.EndUpdate()
  End Sub
  '
  'CmdCancel_Click:キャンセル
  '
  Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
    PVT_FileName = ""             '戻値初期化
    Close()                       'Unload Me
  End Sub
  '
  'CmdOk_Click:OK
  '
  Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
    ' Double-clicking the list acts as OK with the current selection.
    CmdOk_Click(CmdOk, New EventArgs())
  End Sub

  Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
    Err.Clear()
    On Error Resume Next
    If ActiveControl.ToString = TreeViewPath Then '選択ファイル名設定
      If Err.Number <> 0 Then
        Exit Sub
      End If
    End If
    ' With no rows shown, the dialog closes with "". With rows but none selected, the result is ""
    ' and the dialog stays open.
    If PVT_ItemCnt = 0 Then
      PVT_FileName = "" '取り込むファイル無し
      Close()           'Unload Me
    Else
      If ListView1.SelectedItems.Count >= 1 Then
        ' The result joins TreeViewPath and the selected file name. FIL_SetDirForFilter is given
        ' the same Path key Exec used with FIL_GetDirForFilter.
        PVT_FileName = UTY_MakeFullPath(TreeViewPath, ListView1.SelectedItems(0).Text)
        FIL_SetDirForFilter(PVT_Path, TreeViewPath)
      Else
        PVT_FileName = ""   'Init
      End If
      ' GLB_FileMei is set even when the result is empty.
      GLB_FileMei = Path.GetFileName(PVT_FileName)
      If PVT_FileName <> "" Then
        Close()     'Unload Me
      End If
    End If  '取り込むファイル実施
  End Sub  'ボタンクリック事象処理関数

  ''' <summary>
  ''' Each Get helper reads its group's values from sr in order. Values kept in Void are still read,
  ''' so the stream stays in step. The i argument is not read by any of them.
  ''' </summary>
  Private Sub GetUSERDATA(ByRef sr As StreamReaderEx, ByRef i As Short)
    'パラメータファイル名のセット（今のところ使わない）
    Void = DEFFIL_GetStr(sr)
  End Sub
  Private Sub GetPARATYPE(ByRef sr As StreamReaderEx, ByRef i As Short)
    'パラメータタイプのセット（今のところ使わない）
    Void = DEFFIL_GetVal(sr)
  End Sub
  ''' <summary>
  ''' The MODEL group holds two strings in this order: model, then PVT_Kisyu.
  ''' </summary>
  Private Sub GetMODEL(ByRef sr As StreamReaderEx, ByRef i As Short)
    PVT_Model = DEFFIL_GetStr(sr)
    PVT_Kisyu = DEFFIL_GetStr(sr)
  End Sub
  Private Sub GetCPUVER(ByRef sr As StreamReaderEx, ByRef i As Short)
    'パラメータフォーマットの取得（今のところ使わない）
    Void = DEFFIL_GetVal(sr)
    'CPUバージョン取得（今のところ使わない）
    Void = DEFFIL_GetVal(sr)
  End Sub
  Private Sub GetMOTORMODEL(ByRef sr As StreamReaderEx, ByRef i As Short)
    'モータモデル取得（今のところ使わない）
    Void = DEFFIL_GetStr(sr)
  End Sub
  Private Sub GetPARTICULARAPPLICATION(ByRef sr As StreamReaderEx, ByRef i As Short)
    '用途取得（今のところ使わない）
    Void = DEFFIL_GetStr(sr)
  End Sub
  Private Sub GetPARATYPE32(ByRef sr As StreamReaderEx, ByRef i As Short)
    'パラメータタイプのセット（今のところ使わない）
    Void = DEFFIL_GetVal(sr)
  End Sub
  Private Sub GetUSERDATA32(ByRef sr As StreamReaderEx, ByRef i As Short)
    'パラメータファイル名のセット（今のところ使わない）
    Void = DEFFIL_GetStr(sr)
  End Sub
  Private Sub GetCOMMENT(ByRef sr As StreamReaderEx, ByRef i As Short)
    PVT_Comment = DEFFIL_GetStr_WithSharp(sr)   'コメント入力文字数制限とつけるに変更
  End Sub
  ''' <summary>
  ''' LoadName reads groups until "DEF END". Inside a group, "END" moves to the next group, and
  ''' "DATA" is followed by a number and then the group's values. Any other command jumps to
  ''' LoadErr, which returns False. A read error goes back to reDefStart instead. A file that can't
  ''' be opened is logged and returns False.
  ''' </summary>
  Private Function LoadName(ByRef FName As String) As Boolean
    Dim sr As StreamReaderEx
    Dim retstr As String, cmdstr As String, i As Short, datanum As Short
    LoadName = False


    'ファイルチェック
    Err.Clear()
    On Error Resume Next
    ' The file is read as UTF-16. An open failure is caught by Resume Next and tested on the next
    ' line.
    sr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding("UTF-16"))

    If Err.Number Then
      Call FrmLog.log(rm.GetString("FrmPrmSel_FrmPrmSel_LoadName_CantRead").ToString & FName & ".")
      Exit Function
    Else
      Call FrmLog.log(rm.GetString("FrmPrmSel_FrmPrmSel_LoadName_ReadOut").ToString & FName & ".")
    End If

    'compare file definition
    Do
reDefStart:
      retstr = DEFFIL_GetDataGroupe(sr, i)
      If Err.Number Then Exit Do

      Call FrmLog.log(rm.GetString("FrmPrmSel_FrmPrmSel_LoadName_DataGroup").ToString & retstr)
      ' "DEF END" is the normal end of the definitions, and the function then returns True.
      If retstr = "DEF END" Then Exit Do

      Do
        cmdstr = DEFFIL_GetCmd(sr)
        If Err.Number Then GoTo reDefStart
        If cmdstr = "END" Then GoTo reDefStart
        If cmdstr <> "DATA" Then GoTo LoadErr
        datanum = DEFFIL_GetVal(sr)
        If Err.Number Then GoTo reDefStart

        Select Case retstr
          Case "COMMENT"
            Call GetCOMMENT(sr, datanum)
          Case "WAVE COMMENT"
            Call GetCOMMENT(sr, datanum)
          Case "PARA COMMENT"
            Call GetCOMMENT(sr, datanum)
          Case "FREQ COMMENT"
            Call GetCOMMENT(sr, datanum)
          Case "STEP COMMENT"
            Call GetCOMMENT(sr, datanum)
          Case "MODEL"
            Call GetMODEL(sr, datanum)
          Case "CPU VER"
            Call GetCPUVER(sr, datanum)
          Case "MOTOR MODEL"
            Call GetMOTORMODEL(sr, datanum)
          Case "PARTICULAR APPLICATION"
            Call GetPARTICULARAPPLICATION(sr, datanum)
          ' An unknown group name closes the reader and shows an error box, yet still returns
          ' True.
          Case Else
            sr.Close()
            sr.Dispose()
            Call UTY_ErrBox(rm.GetString("FrmPrmSel_FrmPrmSel_LoadName_definitionFile").ToString & FName & ".")
            LoadName = True
            Exit Function
        End Select
        If Err.Number Then GoTo reDefStart
      Loop
    Loop

    sr.Close()         'ファイルクローズ
    sr.Dispose()
    LoadName = True
    Exit Function
LoadErr:
    Call FrmLog.log(rm.GetString("FrmPrmSel_FrmPrmSel_LoadName_Error").ToString)
    sr.Close()
    sr.Dispose()
  End Function


  Private Sub ListView1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListView1.KeyPress
    ' For GLB_UserLevel 3 or higher, "@" test-loads the focused file with DefFil.FIL_LoadName and
    ' shows the Boolean result.
    If e.KeyChar = "@" AndAlso GLB_UserLevel >= 3 Then
      Dim Ret As Boolean = DefFil.FIL_LoadName(UTY_MakeFullPath(TreeViewPath, ListView1.FocusedItem.Text), False, False)
      MsgBox(rm.GetString("FrmPrmSel_FrmPrmSel_ListView1_KeyPress_Trial").ToString & Ret & ".")
    End If
  End Sub


  Private Sub FrmPrmSel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim Ret As Boolean

    ' Scrolling is enabled only when AutoScrolEnable returns True for this form.
    Icon = rm.GetObject("IcoWELVAREX")    'IcoWELVAREXアイコン設定
    Ret = AutoScrolEnable(Name, Me.GetType)
    If Ret Then
      Me.AutoScroll = True
    End If
    PVT_FList = New List(Of String())
    ' Drives are listed by their first two characters, so "C:\" becomes "C:". This matches
    ' PVT_OrgDrive, which Exec set before ShowDialog.
    For Each d As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
      Drive1.Items.Add(Strings.Left(d.Name, 2))
    Next

    For Idx As Integer = 0 To Drive1.Items.Count - 1
      If Drive1.Items(Idx).ToString = PVT_OrgDrive Then
        Drive1.SelectedIndex = Idx
      End If
    Next
    ' LoadFlg lets cbxAllDisplay_CheckedChanged refilter only after Load has finished.
    LoadFlg = True
  End Sub
  'treeView
  Private Sub AddParentNode(ByVal Nodes As System.Windows.Forms.TreeNodeCollection,
                                ByVal Folder As String) '追加するフォルダーの名称
    '与えられた相対パスを表すノードを再帰的に追加します。
    Dim index As Integer = Folder.IndexOf("\")
    ' Splits the path at the first "\" and recurses. For example, "C:\Data\Prm" adds "C:", then
    ' "Data" under it, then the leaf "Prm". An empty remainder, as from a trailing "\", adds
    ' nothing.
    Try
      If index >= 0 Then
        'パスを分割する
        Dim root As System.Windows.Forms.TreeNode = Nodes.Add(Folder.Substring(0, index))
        Dim subFolder As String = Folder.Substring(index + 1, Folder.Length - index - 1)
        AddParentNode(root.Nodes, subFolder)
        root.EnsureVisible()
      ElseIf Folder.Length > 0 Then
        Nodes.Add(Folder).EnsureVisible()
      End If
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Adds the non-hidden subfolders of the node. The trailing "\" turns a drive node such as "C:"
  ''' into the root "C:\" rather than the current folder on that drive. On any exception,
  ''' GetDirectories throws before the loop, so the error is shown and no children are added.
  ''' </summary>
  Private Sub AddNode(ByVal Node As TreeNode) '追加するフォルダーの名称
    Dim i As Integer
    Try
      Dim dInfo As New IO.DirectoryInfo(Node.FullPath & "\")
      Dim achildren() As IO.DirectoryInfo = dInfo.GetDirectories()
      For i = 0 To achildren.Length - 1
        If (achildren(i).Attributes And IO.FileAttributes.Hidden) <> IO.FileAttributes.Hidden Then
          Node.Nodes.Add(achildren(i).Name)
        End If
      Next i
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Returns every node in depth-first, parent-before-children order. FolderSearch uses it to find
  ''' the node whose FullPath matches.
  ''' </summary>
  Private Function GetAllNodes(ByVal Nodes As TreeNodeCollection) As ArrayList
    'TreeNodeのコレクションから、すべてのノードを取得する
    Dim MyArrayList As New ArrayList

    For Each MyTreeViewItem As TreeNode In Nodes
      MyArrayList.Add(MyTreeViewItem)       '現在の階層のノードをコレクションに追加
      If MyTreeViewItem.GetNodeCount(False) > 0 Then
        '下位のノードがある場合は、再帰的に取得する
        MyArrayList.AddRange(GetAllNodes(MyTreeViewItem.Nodes))
      End If
    Next
    Return MyArrayList
  End Function
  '
  '項目クリック時の並び替え
  '
  Private Sub ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
    '項目クリック時の並び替え
    '並び替え
    If ListView1.Sorting = System.Windows.Forms.SortOrder.Descending Then
      'Descending(降順)なら、Ascending(昇順)に設定
      ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
      '並び替えを行うColumnIndexを設定する
      ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column)
    Else
      'Descending(降順)に設定
      ListView1.Sorting = System.Windows.Forms.SortOrder.Descending
      '並び替えを行うColumnIndexを設定する
      ListView1.ListViewItemSorter = New ListViewItemComparerDesc(e.Column)
    End If
  End Sub

  ''' <summary>
  ''' Releasing the mouse on the splitter gives focus back to ListView1.
  ''' </summary>
  Private Sub SplitContainer1_MouseUp(sender As Object, e As MouseEventArgs) Handles SplitContainer1.MouseUp
    ListView1.Select()
  End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from PVT_FList without touching the disk. It runs only after Load and
    ''' once no rescan is pending.
    ''' </summary>
    Private Sub cbxAllDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles cbxAllDisplay.CheckedChanged
        '    ''ListView表示モードにより、表示して良いファイルで表示するかどうか？
        If LoadFlg AndAlso Not StopFlg Then
            Cursor.Current = Cursors.WaitCursor
            ListView1.BeginUpdate() ' ビュー更新の停止
            ListView1.Items.Clear()       'ListBoxに既存データがあったらそれは削除
            ' The count is rebuilt so CmdOk_Click sees the number of rows now visible.
            PVT_ItemCnt = 0
            For i As Integer = 0 To PVT_FList.Count - 1
                If cbxAllDisplay.Checked OrElse PVT_FList(i)(4) = "" OrElse PVT_FList(i)(4) = Glb0.GLB_SeriesMei Then
                    '2016/08/26 フオーマットに合わせた。
                    ' リストビューにリストアイテム追加
                    Dim item As New ListViewItem()
                    item.Text = PVT_FList(i)(0)
                    item.SubItems.Add(PVT_FList(i)(1))
                    item.SubItems.Add(PVT_FList(i)(2))
                    item.SubItems.Add(PVT_FList(i)(3))
                    item.SubItems.Add(PVT_FList(i)(4))
                    ListView1.Items.Add(item)
                    PVT_ItemCnt += 1
                End If
            Next
            ListView1.EndUpdate()                 ' ビュー更新の再開
            Cursor.Current = Cursors.Default()
        End If
    End Sub
End Class
End Namespace
