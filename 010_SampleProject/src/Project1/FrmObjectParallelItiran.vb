' Builds and shows a list of object parameters whose values differ between the current data and a
' compared object file, and saves or reloads that list as CSV. Exec first runs MakeGridData, which
' fills GridData by matching entries field by field, and only then opens the dialog. The Load
' handler then draws the grid with GetGridData and builds the save lines from GridData.
' SaveStrList slot 0 holds the header from GetHeaderStr, and the later slots hold one line per
' difference. CmdSave writes those lines after two FROM/TO records, and a dropped CSV is parsed
' back into GridData by FIL_LoadStringList, GetDiscernment, GetHeader and GetData.
Namespace Project1
Friend Class FrmObjectParallelItiran
	Inherits System.Windows.Forms.Form
	'一覧表対象のｸﾞﾘｯﾄﾞデータ構成
	Private Structure GridObject
		Dim IndexNo As Integer
		Dim MainIdex As String
		Dim SubIdex As String
		Dim [Type] As String
		Dim Name As String
		Dim ValueF As String
		Dim ValueT As String
		Public Function GetDataStr() As String
			' Joins the indices and both values with commas, pads to 23 characters, then appends
			' ",#" and the name; for example "1000,01,10,20" (13 characters) gets ten spaces
			' before ",#Speed". GetData reads this layout back, trimming the padding and dropping
			' the "#" from field 4.
			Dim str As String = (MainIdex + "," + SubIdex + "," + ValueF.ToString + "," + ValueT.ToString).PadRight(23, " "c) + ",#" + Name
			Return str
		End Function
	End Structure
    ''' <summary>
    ''' Holds the differences shown in the grid; GetGridData replaces an empty array with one
    ''' default element so the grid always has a row.
    ''' </summary>
    Private GridData() As GridObject '一覧表対象

    ''' <summary>
    ''' Written as the file's index record by FIL_SaveStringList and required as the first non-"#"
    ''' record by FIL_LoadStringList, so a file is only reloaded if it carries this value.
    ''' </summary>
    Private Const m_ParaCompareIndex As String = "ObjectCompare"   	'<インデックス名>
    ''' <summary>
    ''' Matches the first field of the Save1 records that CmdSave_Click writes and
    ''' FIL_LoadStringList recognises, so the save side and the load side must keep the same text.
    ''' </summary>
    Private Const m_ParaFrom As String = "OBJECT COMP FROM"     ' パラメータファイル インデックス
    Private Const m_ParaTo As String = "OBJECT COMP TO"     ' パラメータファイル インデックス
    ''' <summary>
    ''' Index 0 is reserved for the header line and indices 1 to n hold GridData(0 to n-1) as
    ''' formatted by GetDataStr; it stays Nothing until GetGridData has at least one entry.
    ''' </summary>
    Private SaveStrList() As String 'ファイル出力データ

    ''' <summary>
    ''' Series names written into the FROM and TO records on save; MakeGridData and Exec set them
    ''' for a live comparison, and GetHeader overwrites them when a file is loaded.
    ''' </summary>
    Private FromSeriesMei As String
    Private ToSeriesMei As String


    Public Sub Exec()
        Try

            FromSeriesMei = GLB_SeriesMei
            '対象リストの作成
            MakeGridData()
            ' MakeGridData can close the form and exit on a read failure; GridData is still
            ' assigned afterwards, so a zero-length result here ends the run before the dialog is
            ' shown.
            If GridData.Length <= 0 Then
                MsgBox(rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NoVariation").ToString)
                Exit Sub
            End If
            Me.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    Private Function GetHeaderStr() As String
        Dim fstr As String
        ' Reads both text boxes, so it only gives the final header after the Load handler or
        ' FIL_LoadStringList has filled them.
        fstr = "#" + rm.GetString("FrmObjectParallelItiran_FIL_ParaCompareHeader") + txtCompareFrom.Text + "," + txtCompareTo.Text
        ' Pads to the same 23-character width as GetDataStr, so the header's ",Object Name" lines
        ' up with the ",#name" column of the data lines.
        Dim str As String = fstr.PadRight(23, " "c) + ",Object Name"
        Return str
    End Function
	Private Sub FrmObjectPrn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Icon = rm.GetObject("IcoWELVAREX")
		Me.Font = AppFonts.MiddleFont(False)
		Panel1.Font = AppFonts.SmallFont(False)
		' GetGridData must run before the text boxes are filled, but SaveStrList(0) can only be
		' set after them, because GetHeaderStr reads their text.
		Try
            '現在の状態をｸﾞﾘｯﾄﾞに設定する
            GetGridData()
            '比較先の名称をセットする
            Dim words As String() = Split(GLB_OBJ_File, "\")
            '"\"で区切った一番最後の要素がファイル名
            Dim sFileName As String = words(words.Length - 1)
            '後ろ5文字が".obj5"ならば
            If Microsoft.VisualBasic.Right(sFileName, 4 + "5".Length).ToLower = ".obj5" Then
                sFileName = Microsoft.VisualBasic.Left(sFileName, Len(sFileName) - 4 - "5".Length)
            End If
            ' An empty name comes from an empty GLB_OBJ_File or a path ending in "\", and then the
            ' label is built from the machine name and serial number instead of the file name.
            If sFileName = "" Then
                txtCompareTo.Text = GLB_KiSyuMei & " " & GLB_SerialNo & "(" & rm.GetString("AmpUserDefArea").ToString & ")"
            Else
                txtCompareTo.Text = sFileName & ".obj5"
            End If
            txtCompareFrom.Text = GLB_Obj_Status.ReadName

            ' Skipped when there were no differences, because GetGridData only allocates
            ' SaveStrList when GridData has entries.
            If Not SaveStrList Is Nothing Then
                SaveStrList(0) = GetHeaderStr()
            End If

            FrmParaParallel.Close()

            Me.AllowDrop = True '<ﾏｳｽﾄﾞﾗｯｸﾞｱﾝﾄﾞﾄﾞﾛｯﾌﾟ>

        Catch ex As Exception

        End Try

	End Sub

	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		Me.Close()
	End Sub

	'************************************************************************************************
	'関連付けるテキストファイル名にて決定
	'
	'~~~<機能>
	'同じインデックスで異なる値のリストを作る
	'
	'************************************************************************************************
	Private Sub MakeGridData()
		' Lists every parameter index whose value differs from the matching record read from the
		' compare file, keeping the current value as From and the file value as To.
		Dim i As Integer
		Dim j As Integer
        Dim vList As List(Of GridObject)

        Dim c_ETC As GridObject  '比較データ

		vList = New List(Of GridObject)
		Dim nCnt As Integer = 0

        '-------------------------------------------------------------------------------------------------------
        ' カレントのオブジェクトパラメータを読み込む
        ' - CompareTo : 比較先のデータ
        '-------------------------------------------------------------------------------------------------------
        If GLB_OBJ_File <> "" Then

            ' ファイル読み込み
            ' 拡張子の判別
            Dim sOpenFile As String = GLB_OBJ_File
            ' 後ろ5文字が".obj5"なら
            If Microsoft.VisualBasic.Right(sOpenFile, 4 + "5".Length).ToLower = ".obj5" Then
                ' The extension is removed before the path is passed to CSV_GetObjectDataFromFile,
                ' e.g. "D:\x\m.obj5" becomes "D:\x\m".
                sOpenFile = Microsoft.VisualBasic.Left(sOpenFile, Len(sOpenFile) - 4 - "5".Length)
            End If

            ' Copies of the current parameters and version/model data are taken because the file
            ' read below may overwrite these globals; they are restored right after, so the
            ' comparison still uses the current values as From.
            Dim Bak_GLB_GP_Para() As Glb0.ObjData = CType(GLB_GP_Para.Clone, Glb0.ObjData())
            Dim Bak_GLB_CpuVer() As Glb0.VerType = CType(GLB_CpuVer.Clone, Glb0.VerType())
            Dim Bak_GLB_CpuVerExt() As Glb0.VerTypeExt = CType(GLB_CpuVerExt.Clone, Glb0.VerTypeExt())
            Dim Bak_GLB_MotModel As Glb0.MotType = GLB_MotModel.Clone()

            Dim ret As Boolean = CSV_GetObjectDataFromFile(sOpenFile)
            'CpuVerは書き換わる可能性があるので戻す
            GLB_CpuVer = CType(Bak_GLB_CpuVer.Clone, Glb0.VerType())
            GLB_CpuVerExt = CType(Bak_GLB_CpuVerExt.Clone, Glb0.VerTypeExt())
            GLB_MotModel = Bak_GLB_MotModel.Clone()
            GLB_GP_Para = CType(Bak_GLB_GP_Para.Clone, Glb0.ObjData())

            ' The globals are restored before this check, so a failed read still leaves the
            ' current data untouched.
            If ret = False Then
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadParameter").ToString)
                Me.Close()
                Exit Sub
            End If

            ' Taken after the read, because the series name of the compared file is only available
            ' once CSV_GetObjectDataFromFile has run.
            ToSeriesMei = GLB_SeriesMei2

        End If

        ' Every current entry is compared with every file entry, so the cost is the product of the
        ' two array sizes; an entry counts as the same only when MainIndex, SubIndex, Assort and
        ' No all match.
        For i = LBound(GLB_GP_Para) To UBound(GLB_GP_Para)
            For j = LBound(GLB_OBJ_FileData) To UBound(GLB_OBJ_FileData)
                ' Entries flagged by OBJ_ChkAtr_ReadOnly are never listed, even when their values
                ' differ.
                If OBJ_ChkAtr_ReadOnly(i) = False Then
                    If GLB_GP_Para(i).MainIndex = GLB_OBJ_FileData(j).MainIndex Then
                        If GLB_GP_Para(i).SubIndex = GLB_OBJ_FileData(j).SubIndex Then
                            If GLB_GP_Para(i).Assort = GLB_OBJ_FileData(j).Assort Then
                                If GLB_GP_Para(i).No = GLB_OBJ_FileData(j).No Then
                                    If GLB_GP_Para(i).Value <> GLB_OBJ_FileData(j).Value Then
                                        ' IndexNo is the running count of differences found so
                                        ' far, so rows are numbered 0, 1, 2 in the order of the
                                        ' current parameter array; c_ETC is a structure, so each
                                        ' Add stores its own copy.
                                        c_ETC.IndexNo = nCnt
                                        c_ETC.MainIdex = GLB_GP_Para(i).MainIndex
                                        c_ETC.SubIdex = GLB_GP_Para(i).SubIndex
                                        c_ETC.Name = GLB_GP_Para(i).Name
                                        c_ETC.ValueF = GLB_GP_Para(i).Value         'From
                                        c_ETC.ValueT = GLB_OBJ_FileData(j).Value    'To
                                        nCnt += 1
                                        vList.Add(c_ETC)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
		Next i

		GridData = vList.ToArray()

	End Sub

    Private Function OBJ_ChkAtr_ReadOnly(ByVal index As Integer) As Boolean
        ' Tests only the bit with value 256 in Attrib; any other bits set do not affect the
        ' result.
        If (GLB_GP_Para(index).Attrib And 256) = 0 Then
            OBJ_ChkAtr_ReadOnly = False
        Else
            OBJ_ChkAtr_ReadOnly = True
        End If
    End Function

	'************************************************************************************************
	'ｸﾞﾘｯﾄﾞの描画
	'
	'************************************************************************************************
	Private Sub GetGridData()

		' Builds SaveStrList from GridData, sets the column headers and grid width, and copies
		' each GridData entry into its row.
		Dim i As Integer
		Dim StyleLeft As DataGridViewCellStyle
        dvgData.Enabled = False
		' Is -1 when GridData is empty, which turns off saving and leaves one blank placeholder
		' row.
		Dim gGridDataMax As Integer = GridData.Length - 1 'ｸﾞﾘｯﾄﾞのMAX記録

		If gGridDataMax < 0 Then
			ReDim GridData(0)
			CmdSave.Enabled = False
        Else
            CmdSave.Enabled = True
            ' Sized one larger than GridData so slot 0 can take the header, e.g. 3 differences
            ' give indices 0 to 3.
            ReDim SaveStrList(0 To gGridDataMax + 1)
            For i = 0 To gGridDataMax
                SaveStrList(i + 1) = GridData(i).GetDataStr()
            Next
		End If

		' Sums the widths of the visible columns only, so hiding a column in the designer shrinks
		' the grid.
		Dim TotalWidth As Integer = 0
		StyleLeft = New DataGridViewCellStyle

        StyleLeft.BackColor = System.Drawing.SystemColors.Control
        StyleLeft.ForeColor = System.Drawing.SystemColors.ControlText
        StyleLeft.SelectionBackColor = System.Drawing.SystemColors.Control
        StyleLeft.SelectionForeColor = System.Drawing.SystemColors.ControlText
        StyleLeft.Alignment = DataGridViewContentAlignment.MiddleCenter

        With dvgData

            .RowCount = GridData.Length

            .ColumnHeadersDefaultCellStyle = StyleLeft

            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


            With dvgCMain
                .HeaderText = "Main Index"
                If .Visible Then TotalWidth += .Width
            End With

            With dvgCSub
                .HeaderText = "Sub Index"
                If .Visible Then TotalWidth += .Width
            End With

            With dvgCName
                .HeaderText = "Object Name"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                If .Visible Then TotalWidth += .Width
            End With

            With dvgCFromValue
                .HeaderText = rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_FromHeader").ToString
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If .Visible Then TotalWidth += .Width
            End With
            With dvgCToValue
                .HeaderText = rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_ToHeader").ToString
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If .Visible Then TotalWidth += .Width
            End With
            With dvgCIndexNo
                .HeaderText = rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_IndexNoHeader").ToString
                If .Visible Then TotalWidth += .Width
            End With

            ' The extra 21 pixels are added on top of the visible column widths when sizing the
            ' grid.
            .Width = TotalWidth + 21
            .Enabled = True


            'ｸﾞﾘｯﾄﾞにﾃﾞｰﾀを渡す
            For i = 0 To GridData.Length - 1
                ' Cells are looked up by column name, so renaming a designer column breaks these
                ' lines.
                .Rows(i).Cells("dvgCMain").Value = GridData(i).MainIdex
                .Rows(i).Cells("dvgCSub").Value = GridData(i).SubIdex
                .Rows(i).Cells("dvgCName").Value = GridData(i).Name
                .Rows(i).Cells("dvgCFromValue").Value = GridData(i).ValueF
                .Rows(i).Cells("dvgCToValue").Value = GridData(i).ValueT
                .Rows(i).Cells("dvgCIndexNo").Value = CStr(GridData(i).IndexNo)

            Next i

        End With

    End Sub

    ''' <summary>
    ''' Tab moves within the grid instead of leaving it. On a row that is not the last, Tab selects
    ''' that row's To cell. Shift+Tab on a row that is not the first selects the Main cell of the
    ''' row above. On the first row with Shift, or the last row without Shift, focus moves to the
    ''' previous or next control.
    ''' </summary>
    Private Sub dvgData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgData.KeyDown
        If e.KeyCode = Keys.Tab Then
            With dvgData
                ' Scans every row for a selected one; the Return calls stop the default Tab
                ' handling once a cell has been chosen.
                For i As Integer = 0 To .RowCount - 1
                    '選択されている行があればそこで検索
                    If .Rows(i).Selected Then
                        If e.Shift Then
                            If i = 0 Then
                                'タブコントロールの制御
                                SelectNextControl(Me.ActiveControl, False, True, True, True)
                            Else
                                .Rows(i - 1).Cells("dvgCMain").Selected = True
                                Return
                            End If
                        Else
                            If i = (.RowCount - 1) Then
                                'タブコントロールの制御
                                SelectNextControl(Me.ActiveControl, True, True, True, True)
                            Else
                                .Rows(i).Cells("dvgCToValue").Selected = True
                                Return
                            End If
                        End If
                    End If
                Next
            End With
        End If
    End Sub

    Private Sub dvgData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvgData.Enter
        'フォーカスを設定したときにチェックする
        dvgData.Rows(0).Selected = True
        ' Row 0 is selected first, so SelectSet always has a row to start from when the grid gains
        ' focus.
        SelectSet()

    End Sub
    '************************************************************************************************
    '選択ｾﾙ初期化処理
    '
    '~~~<機能>
    '   選択されている行のセルを選択
    '
    '************************************************************************************************
    Private Function SelectSet() As Boolean
        ' Selects the Main cell of the first selected row and returns False only if doing so
        ' throws.
        SelectSet = True

            Try
            Dim i As Integer
            With dvgData
                For i = 0 To .RowCount - 1
                    With .Rows(i)
                        If .Selected Then
                            .Cells("dvgCMain").Selected = True
                            Exit For
                        End If
                    End With
                Next i
            End With

        Catch ex As Exception
            SelectSet = False
        End Try

    End Function

    ''' <summary>
    ''' Asks for a file name, stops if the dialog was cancelled or communication had to resume, then
    ''' writes the FROM/TO records followed by SaveStrList under a named mutex.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Dim FName As String
		Dim Save1(1) As String

        Try
            'ファイル名を取得する
            com.ComResume = False
            ' ComResume is cleared before the dialog so that a True value afterwards can only have
            ' been set during file selection.
            FName = FIL_SelectFile("obj", "write", F_FILTER_CSV)
            If FName = "" Then Exit Sub

            '********************************************************************************
            '通信を再開しファイル出力処理をする必要がある場合、
            '通信を中断していたことを通知し、処理を中止する
            '********************************************************************************
            If com.ComResume Then
                ' The message differs only by communication type, and in both cases nothing is
                ' written.
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            Else
                com.ComResume = False
            End If


            '------------------------------------------------------------
            ' ファイル出力処理（ヘッダ部分のみ）
            '------------------------------------------------------------
            If FIL_SaveYame(FName) Then Exit Sub

            '********************************************************************************
            '通信を再開しファイル出力処理をする必要がある場合、
            '通信を中断していたことを通知し、処理を中止する
            '********************************************************************************
            If com.ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If

        Catch ex As Exception
            Exit Sub
        End Try

		' Save1 holds the two header records; the quoted compare names are what GetHeader parses
		' back, and the trailing ",," gives empty extra fields.
		working(rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString, True)
		'***ファイル書き込み ********************************************************************
		'ＣＳＶデータの作成
		Save1(0) = "OBJECT COMP FROM," + FromSeriesMei + ",""" & txtCompareFrom.Text & """,,"
		' ToSeriesMei is only set by MakeGridData when a compare file was read, or by a previous
		' load, so otherwise this series field is written empty.
		Save1(1) = "OBJECT COMP TO," + ToSeriesMei + ",""" & txtCompareTo.Text & """,,"

        ' A named mutex keeps this write from overlapping with any other code that uses the same
        ' product-name-based name; if it is not obtained within 1000 ms, nothing is written and no
        ' message is shown.
        Dim m As New System.Threading.Mutex(False, Application.ProductName & "USerPRC")
        Try
            If m.WaitOne(1000, False) Then
                Try
                    'CSVファイル出力
                    If rm.GetString("EncordName").ToString <> "UTF-16" Then
                        ' For encodings other than UTF-16, the UI culture is switched to en-US
                        ' only for the duration of the write and then set back to the stored
                        ' culture.
                        Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                        DefFil.FIL_SaveStringList(FName, m_ParaCompareIndex, Save1, SaveStrList)
                        Threading.Thread.CurrentThread.CurrentUICulture = culture
                    Else
                        DefFil.FIL_SaveStringList(FName, m_ParaCompareIndex, Save1, SaveStrList)
                    End If
                Finally
                    m.ReleaseMutex()
                End Try
            End If
        Finally
            m.Close()
        End Try

	End Sub

	'************************************************************************************************
	'マウスカーソル制御及びバーに表示するメッセージの制御
	'
	'~~~<機能>
	'処理中のメッセージとマウスカーソルをビジーにする
	'
	'************************************************************************************************
	Private Sub working(ByRef msg As String, ByRef SW As Boolean)

		' An empty message leaves the status bar as it is; SW chooses between the wait cursor and
		' the default cursor.
		If msg <> "" Then
			Panaterm.UpdStat(msg)
		End If

		If SW Then
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Else
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End If

	End Sub

    ''' <summary>
    ''' Only a drag of exactly one file shows the drop effect; several files or non-file data are
    ''' refused.
    ''' </summary>
    Private Sub FrmObjecParallelItiran_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        '単一ファイルチェック
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FrmObjecParallelItiran_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim FName As String     ' ファイル名
        Dim files() As String   ' ファイル名の配列
        Dim flist As String
        Dim ret As Boolean
        'ウィンドウをアクティブにする
        Activate()
        files = e.Data.GetData(DataFormats.FileDrop, False)
        ' ドラッグ＆ドロップ禁止
        Try
            ' Dropping stays off while the file loads and is turned back on in Finally, whether
            ' the load succeeds, fails or exits early.
            Me.AllowDrop = False

            ' ファイル名を取得する
            FName = files(0)

            '拡張子のチェック
            If System.IO.Path.GetExtension(FName).ToLower <> ".csv" Then
                ' Only the ".csv" extension in any letter case passes; the contents are checked
                ' later by FIL_LoadStringList.
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
                Exit Sub
            End If

            'ファイル読込
            flist = rm.GetString("FileLoading").ToString
            working(flist, True)
            ' Replaces GridData and both compare labels with the file's contents; the result only
            ' picks the status text shown afterwards.
            ret = FIL_LoadStringList(FName)
            If ret Then
                flist = rm.GetString("FileReadingCompleted")
                working(flist, False)
            Else
                flist = rm.GetString("ReadingFailed")
                working(flist, False)
            End If

        Catch ex As Exception
            flist = rm.GetString("ReadingFailed").ToString
            working(flist, False)
        Finally
            ' ドラッグ＆ドロップ許可
            Me.AllowDrop = True
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only after a complete parse; a missing file or a first record other than
    ''' m_ParaCompareIndex jumps to the exit label with False still set, and the grid is left
    ''' unchanged.
    ''' </summary>
    Private Function FIL_LoadStringList( _
    ByRef FName As String) As Boolean

        Dim Dis() As String
        Dim sTemp As String

        Dim sr As StreamReaderEx = Nothing

        FIL_LoadStringList = False

        Try

            'ファイルを開く
            If My.Computer.FileSystem.FileExists(FName) = False Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") + FName, 4)
                GoTo FIL_LoadCsv_Exit
            End If

            ' The text encoding name comes from the same resource key that CmdSave_Click tests, so
            ' files are read with the encoding used to write them.
            sr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName")))

            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)

            '読込中マークをカーソルにする
            Cursor.Current = Cursors.WaitCursor
            ' 見出しの読みとばし
            Dis = GetDiscernment(sr)
            ' GetDiscernment skips "#" lines, so this is the first record that is not a comment,
            ' such as the index record written on save.
            If Dis(0) <> m_ParaCompareIndex Then
                'ObjectCompareでない場合ぬけます
                GoTo FIL_LoadCsv_Exit
            End If

            ' 空白にしないと追記するので空白にする
            txtCompareFrom.Text = ""
            txtCompareTo.Text = ""

            Dim vList As List(Of GridObject)

            vList = New List(Of GridObject)

            ' IndexNo is renumbered from 0 in file order, so numbers stored in the file's data
            ' lines are not used.
            Dim listCount As Integer = 0
            Dim gdata As GridObject

            '一行読込ループ
            Do While (True)

                Dis = GetDiscernment(sr)
                ' GetDiscernment turns end of file or a read error into "CSV END", which
                ' guarantees this loop ends.
                Select Case Dis(0)
                    Case "CSV END", "END" 'データ終端
                        Exit Do
                    ' A FROM or TO record sets the series name and the label of its side, and if
                    ' the record appears more than once, the last one wins.
                    Case m_ParaFrom
                        sTemp = ""
                        GetHeader(Dis, FromSeriesMei, sTemp)
                        txtCompareFrom.Text = sTemp
                        Continue Do
                    Case m_ParaTo
                        sTemp = ""
                        GetHeader(Dis, ToSeriesMei, sTemp)
                        txtCompareTo.Text = sTemp
                        Continue Do
                    ' Every other record is treated as a data line, and only lines that GetData
                    ' accepts, meaning those with a non-empty name in field 4, become rows.
                    Case Else
                        '読み込みデータ有
                        gdata = New GridObject
                        If GetData(Dis, gdata) Then
                            gdata.IndexNo = listCount
                            listCount += 1
                            vList.Add(gdata)
                        End If
                End Select

            Loop

            '一覧表データに反映する
            GridData = vList.ToArray()        'ﾌｧｲﾙから一覧表を得る

            ' GetGridData rebuilds SaveStrList from the loaded rows, so a later save writes what
            ' was loaded; the header slot is set afterwards because it reads the text boxes filled
            ' above.
            GetGridData()
            If Not SaveStrList Is Nothing Then SaveStrList(0) = GetHeaderStr()

            FIL_LoadStringList = True

FIL_LoadCsv_Exit:

        Catch ex As Exception
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") + FName, 4)
        Finally
            If Not sr Is Nothing Then
                sr.Close()
                sr.Dispose()
            End If
            Cursor.Current = Cursors.Default
        End Try

    End Function
    ''' <summary>
    ''' Returns the comma-split fields of the next line whose first trimmed field does not start
    ''' with "#". It returns the single element "CSV END" at end of file or on any error, and a
    ''' single-element array when the line is "END" or "CSV END".
    ''' </summary>
    Private Function GetDiscernment(ByRef sr As StreamReaderEx) As String()
        Dim get_str As String
        Dim buf() As String
        Dim check_str As String
        Try
            If sr.getEof Then
                ReDim buf(0)
                buf(0) = "CSV END"
                GoTo TAG_DEF
            End If
            Do
                get_str = sr.LineInput
                ' Split ignores quotes, so a quoted name containing commas arrives in several
                ' fields; GetHeader joins them back together.
                buf = Split(get_str, ",")
                check_str = Trim(buf(0))

                ' The header written by GetHeaderStr starts with "#", so it is skipped here along
                ' with other comment lines, while data lines start with a main index.
                Select Case check_str.Substring(0, 1)
                    Case "#"
                        '"#"で始まるもの
                    Case Else
                        'その他
                        If check_str = "CSV END" OrElse check_str = "END" Then
                            ReDim buf(0)
                            buf(0) = check_str
                        End If
                        GoTo TAG_DEF_0
                End Select

            Loop While Not sr.getEof

            ' Reached only when every remaining line was a "#" line, so trailing comments count as
            ' end of data.
            ReDim buf(0)
            buf(0) = "CSV END"

TAG_DEF_0:


        Catch ex As Exception
            ReDim buf(0)
            buf(0) = "CSV END"
        End Try
TAG_DEF:
        GetDiscernment = buf

    End Function
    ''' <summary>
    ''' Reads item 1 as the series name and item 2 onward as a quoted name. For example, the fields
    ''' OBJECT COMP FROM | S1 | "a | b.obj5" | | give SeriesMei "S1" and FileName "a,b.obj5".
    ''' </summary>
    Private Sub GetHeader(ByRef GetItem() As String, ByRef SeriesMei As String, ByRef FileName As String)
        Dim i As Integer
        Dim start As Integer
        Dim Index As Integer
        Dim treatment_name As String = ""
        Try
            start = 0
            For i = 1 To GetItem.Length - 1
                Select Case start
                    ' State 0 takes the series name. State 1 strips an opening quote and moves to
                    ' state 3 if the closing quote is in the same field, or to state 2 otherwise.
                    ' State 2 appends later fields until one brings the closing quote, and state 3
                    ' stops.
                    Case 0 'シリーズ名称
                        SeriesMei = Trim(GetItem(i))
                        start += 1
                    Case 1 '補正名称
                        treatment_name = LTrim(GetItem(i))
                        If treatment_name.Length > 0 AndAlso treatment_name.Substring(0, 1) = """" Then
                            treatment_name = treatment_name.Substring(1)
                            Index = treatment_name.LastIndexOf("""")
                            If Index >= 0 Then
                                treatment_name = treatment_name.Remove(Index, 1)
                                start += 2
                            Else
                                start += 1
                            End If
                        Else
                            ' An unquoted name is taken as a single field with leading spaces
                            ' removed, and any fields after it are ignored.
                            start += 2
                        End If
                    Case 2  '2個目以降
                        treatment_name += "," & GetItem(i)
                        Index = treatment_name.LastIndexOf("""")
                        If Index >= 0 Then
                            treatment_name = treatment_name.Remove(Index, 1)
                            start += 1
                        End If
                    Case Else
                        Exit For
                End Select
            Next
        Finally
            ' Runs in Finally, so the name parsed so far is still handed back even if parsing
            ' throws; the exception itself then reaches FIL_LoadStringList's Catch.
            FileName = treatment_name
        End Try
    End Sub
    ''' <summary>
    ''' Maps fields 0 to 4 to main index, sub index, From value, To value and name, ignoring any
    ''' extra fields.
    ''' </summary>
    Private Function GetData(ByRef GetItem() As String, ByRef gData As GridObject) As Boolean
        Dim result As Boolean = False
        Dim Temp As String
        gData.Name = ""
        For i As Integer = 0 To GetItem.Length - 1
            Select Case i
                Case 0  'ﾒｲﾝｲﾝﾃﾞｯｸｽ
                    gData.MainIdex = Trim(GetItem(i))
                Case 1  'ｻﾌﾞｲﾝﾃﾞｯｸｽ
                    gData.SubIdex = Trim(GetItem(i))
                Case 2  'From値
                    gData.ValueF = Trim(GetItem(i))
                Case 3  'To値
                    gData.ValueT = Trim(GetItem(i))
                Case 4  '項目名
                    Temp = Trim(GetItem(i))
                    ' Mid from position 2 drops the "#" that GetDataStr writes in front of the
                    ' name, e.g. "#Speed" becomes "Speed".
                    gData.Name = Mid(Temp, 2)
                Case Else
                    Exit For
            End Select
        Next
        ' A line with fewer than five fields, or with only "#" in field 4, leaves Name empty and
        ' is rejected, which keeps stray non-data lines out of the grid.
        If gData.Name <> "" Then result = True
        Return result
    End Function
End Class

End Namespace
