' Writes tagged CSV records for wave graph, reference wave, parameter, frequency and FFT graph
' data and their conditions to a StreamWriterEx, and loads wave condition, wave data and
' wave-plus-parameter files through FIL_CSVLoadName. Each Put routine writes one line whose first
' field names the record, and most pad the line with trailing commas. The load functions follow
' one pattern: snapshot the version, motor model, measurement condition and wave data globals;
' reset the version globals; load; then restore the snapshot when the load fails. Version and
' motor model are also restored whenever a port is open, so a connected device's identity survives
' a file load. FIL_SavePara writes the parameter table through FIL_PutDef, with error checks after
' opening and after closing.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math
Imports System.Text


Namespace Project1
Partial Module DefFil

#Region "Save To file Wave File"
    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutWAVEGRAPHDATAVER5_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)
        '波形データをセーブする
        Const LINELEN As Integer = 20
        ' Counts the checked measurement items; the line is written only when at least one is
        ' checked.
        Dim cnt As Short
        Dim pData() As Double
        Dim line As String

        ' Sized to the same upper bound as MesNo so every index visited by the loop below is
        ' valid.
        ReDim pData(UBound(WGD.GLB_WaveMC.MesNo))

        ' データ番号をそろえる
        line = Format(i + 1, "0000")


        cnt = 0
        ' A comma is added before every item, checked or not, because line always starts with the
        ' sample number. An unchecked item therefore still takes an empty column, which keeps each
        ' item in a fixed column position.
        For no As Short = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
            If line <> "" Then
                line &= ","
            End If
            ' チェックされている測定項目を探す
            If WGD.GLB_WaveMC.MesReq(no) = True Then
                cnt += 1
                ' The value for sample i is taken from item no's NamaGraph buffer and formatted
                ' with one decimal place using JPNCulture, so the decimal separator does not
                ' depend on the machine's culture.
                pData(no) = WGD.WGDAT(no).NamaGraph(i)
                line &= pData(no).ToString("0.0", JPNCulture)
            Else
                pData(no) = 0
            End If
        Next

        ' 測定項目がいくつか選択している場合
        If cnt <> 0 Then
            ' Pads the row to LINELEN (20) fields. The tag, the sample number and the UBound+1
            ' item columns make UBound+3 fields. For example, with UBound 9 the row has 12 fields
            ' and gets 20-12 = 8 trailing commas. When there are more items than that, Cmt is
            ' clamped to 0 and no padding is added.
            Dim Cmt As Short = LINELEN - (UBound(WGD.GLB_WaveMC.MesNo) + 3)
            If Cmt <= 0 Then
                Cmt = 0
            End If
            sw.PrintLine("WAVE GRAPH DATA," & line & "".PadRight(Cmt, ","c))
        End If
    End Sub

    ''' <summary>
    ''' Same layout as PutWAVEGRAPHDATAVER5_CSV, but it reads the conditions and data of reference
    ''' set RefNo, and its tag carries RefNo+1 as two digits, so RefNo 0 gives "WAVE REF01 GRAPH
    ''' DATA".
    ''' </summary>
    Private Sub PutWAVEREFGRAPHDATAVER5_CSV(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef RefNo As Short)
        '波形データをセーブする
        Const LINELEN As Integer = 20
        Dim cnt As Short
        Dim pData() As Double
        Dim line As String

        ' The bound comes from the reference set's own MesNo, so the loop and pData use that set's
        ' item count.
        ReDim pData(UBound(WGD.GLB_WaveMCRef(RefNo).MesNo))

        ' データ番号をそろえる

        line = Format(i + 1, "0000")


        cnt = 0
        For no As Short = LBound(WGD.GLB_WaveMCRef(RefNo).MesNo) To UBound(WGD.GLB_WaveMCRef(RefNo).MesNo)
            If line <> "" Then
                line &= ","
            End If
            ' チェックされている測定項目を探す
            If WGD.GLB_WaveMCRef(RefNo).MesReq(no) = True Then
                cnt += 1
                ' WGDATRef is indexed by reference set first and then by item.
                pData(no) = WGD.WGDATRef(RefNo, no).NamaGraph(i)
                line &= pData(no).ToString("0.0", JPNCulture)
            Else
                pData(no) = 0
            End If
        Next

        ' 測定項目がいくつか選択している場合
        If cnt <> 0 Then
            Dim Cmt As Short = LINELEN - (UBound(WGD.GLB_WaveMC.MesNo) + 3)
            If Cmt <= 0 Then
                Cmt = 0
            End If

            sw.PrintLine("WAVE REF" & Format(RefNo + 1, "00") & " GRAPH DATA," & line & "".PadRight(Cmt, ","c))
        End If
    End Sub


    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutPARADATA_CSV(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef EncordChange As Boolean)

        ' Walks the whole 77 by 257 user parameter table and writes one line for each entry whose
        ' use flag is set: table number, data number, value, then a '#'-prefixed menu name.
        Dim tno As Integer
        Dim dno As Integer

        For tno = 0 To 76
            For dno = 0 To 256
                If GLB_user_use(tno, dno) = True Then
                    sw.PrintLine(tno & "," & dno & "," & GLB_user_data(tno, dno), ",#" & GLB_ParaMenu(tno, dno).Name)
                End If
            Next dno
        Next tno
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFREQGRAPHDATA_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16
        Dim ChBuf As Short
        Dim IntBuf As Integer

        line = Format(i + 1, "0000")

        ' The low bit of the raw word is written as its own column.
        ChBuf = FileRD.RBuf(i) And &H1
        IntBuf = FileRD.RBuf(i)
        ' The rest of the word is halved with integer division. Values below 2 are first reduced
        ' by one. For example, 5 gives channel 1 and value 2; 1 becomes 0 and gives 0; 0 becomes
        ' -1, and -1\2 truncates toward zero to 0.
        If IntBuf < 2 Then
            IntBuf = IntBuf - 1
        End If
        IntBuf = IntBuf \ 2

        ' The raw word is also written after a '#', formatted by UTY_0xHex4, so the undivided
        ' value remains in the row.
        line = line & "," & ChBuf & "," & IntBuf & ",#" & UTY_0xHex4(FileRD.RBuf(i))

        ' Adds a fixed 6 trailing commas.
        Cmt = LINELEN - 4

        sw.PrintLine("FREQ GRAPH DATA," & line & "".PadRight(Cmt, ","c))
    End Sub


    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFREQGRAPHREF_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16
        Dim ChBuf As Short
        Dim IntBuf As Integer

        line = Format(i + 1, "0000")

        ' Same split as PutFREQGRAPHDATA_CSV, but taken from the reference buffer FileRefRD.
        ChBuf = FileRefRD.RBuf(i) And &H1
        IntBuf = FileRefRD.RBuf(i)
        If IntBuf < 2 Then
            IntBuf = IntBuf - 1
        End If
        IntBuf = IntBuf \ 2

        line = line & "," & ChBuf & "," & IntBuf & ",#" & UTY_0xHex4(FileRefRD.RBuf(i))

        Cmt = LINELEN - 4

        sw.PrintLine("FREQ GRAPH REF," & line & "".PadRight(Cmt, ","c))
    End Sub


    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFREQGRAPHSTAT_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16


        ' Writes the ready flags of the measured and reference frequency data as "-1" for True and
        ' "0" for False, followed by 8 padding commas.
        line = (IIf(FileRD.DataReady, "-1", "0") & ",") & IIf(FileRefRD.DataReady, "-1", "0")


        Cmt = LINELEN - 2

        sw.PrintLine("FREQ GRAPH STAT," & line & "".PadRight(Cmt, ","c))
    End Sub


    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFFTGRAPHDATA_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16
        Dim buf, ybuf, yebuf As Double

        line = Format(i + 1, "0000")

        ' XBuf holds an exponent of ten, so it is written back as a plain value. For example, 2.0
        ' is written as 100.00. The two Y columns come from GGD and PGD for the same index i.
        buf = (10.0 ^ GGD.XBuf(i))
        ybuf = GGD.YBuf(i)
        yebuf = PGD.YBuf(i)
        line = line & "," & buf.ToString("0.00", JPNCulture) & "," & ybuf.ToString("0.00", JPNCulture) & "," & yebuf.ToString("0.00", JPNCulture)

        Cmt = LINELEN - 4

        sw.PrintLine("FFT GRAPH DATA," & line & "".PadRight(Cmt, ","c))
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFFTGRAPHREF_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16
        Dim buf, ybuf, yebuf As Double

        line = Format(i + 1, "0000")

        ' The reference counterpart reads RefGGD and RefPGD, with the same power-of-ten conversion
        ' on X.
        buf = (10.0 ^ RefGGD.XBuf(i))
        ybuf = RefGGD.YBuf(i)
        yebuf = RefPGD.YBuf(i)
        line = line & "," & buf.ToString("0.00", JPNCulture) & "," & ybuf.ToString("0.00", JPNCulture) & "," & yebuf.ToString("0.00", JPNCulture)

        Cmt = LINELEN - 4

        sw.PrintLine("FFT GRAPH REF," & line & "".PadRight(Cmt, ","c))
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFREQGRAPHCONDITION_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16


        ' The third column holds Amp when Mode is 0 and Trq otherwise. Mode is written as the last
        ' field, so a reader has to look at it to know which quantity the third column holds.
        If FileRD.Mode = 0 Then
            line = FileRD.Pnt & "," & FileRD.Smp & "," & FileRD.Amp & "," & FileRD.Off & "," & FileRD.BuI & "," & FileRD.KisyuCode & "," & FileRD.Mode
        Else
            line = FileRD.Pnt & "," & FileRD.Smp & "," & FileRD.Trq & "," & FileRD.Off & "," & FileRD.BuI & "," & FileRD.KisyuCode & "," & FileRD.Mode
        End If

        Cmt = LINELEN - 7

        sw.PrintLine("FREQ GRAPH CONDITION," & line & "".PadRight(Cmt, ","c))
    End Sub

    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFREQGRAPHCONDITION_V35_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16
        Dim Ucov As Short
        ' When the feature flag is off, FileRD.Fce is zeroed in the shared record itself, not only
        ' in the output. Any later use of FileRD.Fce sees 0.
        If GLB_FftFceEnabled = True Then
            Ucov = 1
        Else
            Ucov = 0
            FileRD.Fce = 0
        End If

        ' Two columns: 1 or 0 for the enabled flag, then the Fce value.
        line = Ucov & "," & FileRD.Fce

        Cmt = LINELEN - 2

        sw.PrintLine("FREQ GRAPH CONDITION V3.5," & line & "".PadRight(Cmt, ","c))
    End Sub


    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       i          As Short
    ' 返値: なし
    '
    Private Sub PutFREQGRAPHVIEW_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)

        Const LINELEN As Integer = 10
        Dim line As String, Cmt As Int16

        ' Writes the ten view settings of FileFV (positions, magnifications, smoothing, cursor and
        ' the CovSw switch) in that fixed column order.
        line = FileFV.FrqPos & "," & FileFV.FrqMag & "," & FileFV.PsePos & "," & FileFV.PseMag & "," & FileFV.TimPos & "," & FileFV.TimMag & "," & FileFV.Smoothing & "," & FileFV.CurSw & "," & FileFV.CurPos & "," & FileFV.CovSw
        Cmt = LINELEN - 7

        sw.PrintLine("FREQ GRAPH VIEW," & line & "".PadRight(Cmt, ","c))
    End Sub

#End Region

#Region "FIL_LoadWaveCond"
    '-------------------------------------------------------------------------------
    ' 機能: ファイルからのロード
    ' 返値: Boolean
    '
    ' 機能説明: 波形データの読み込み
    '
    Public Function FIL_LoadWaveCond(ByRef FName As String) As Boolean
        Dim rslt As Boolean
        Dim wWGCOND As WGD.MesCond
        Dim wWGCONDRef() As WGD.MesCond
        Dim wCpuVer() As VerType
        Dim wCpuVerExt() As VerTypeExt
        Dim wMotModel As Glb0.MotType
        Dim FoundWaveGroup() As TypeGrpMsrItm
        Dim WavData() As WavGrpDat
        Dim WavDataRef(,) As WavGrpDat
        ' The function returns False on any early exit. It becomes True only at the end, when the
        ' load succeeded.
        FIL_LoadWaveCond = False

        ' Resets the file version before loading so that a version set by an earlier load does not
        ' carry over.
        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2

        If FName = "" Then Exit Function
        ' The extension test compares the last five characters case-insensitively, so "X.WGC6" is
        ' accepted and anything other than .wgc5 or .wgc6 is rejected with a message.
        If Not ((LCase(Microsoft.VisualBasic.Right(FName, 5)) = ".wgc5") Or _
            (LCase(Microsoft.VisualBasic.Right(FName, 5)) = ".wgc6")) Then
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_Read").ToString)
            Exit Function
        End If
        '旧データ退避
        wCpuVer = GLB_CpuVer.Clone
        wCpuVerExt = GLB_CpuVerExt.Clone
        wMotModel = GLB_MotModel.Clone
        wWGCOND = Nothing
        wWGCONDRef = WGD.GLB_WaveMCRef.Clone
        FoundWaveGroup = GLB_GrpMsrItm.Clone
        WavData = WGDAT.Clone
        WavDataRef = WGDATRef.Clone

        wWGCOND = WGD.GLB_WaveMC

        'バージョン初期化 InitializeMnuCpuVerでは不足
        For i As Integer = 0 To 2        '0～2
            GLB_CpuVer(i).Initialize()
        Next
        For i As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()


        '読み込み用再初期化
        Dim PortOpened As Boolean
        ' Records whether a port is open before loading. The open state later decides whether the
        ' version and motor model keep the file's values.
        PortOpened = (GLB_Port <> EnumPORTTYPE.NON) '通信開いてるか
        ' Cleared first so that only a communication resume raised during this load is treated as
        ' a failure.
        com.ComResume = False
        rslt = FIL_CSVLoadName(FName, False, True, 4)
        ' A communication resume forces failure even when the load itself returned True, with a
        ' message that depends on whether Wi-Fi is in use.
        If com.ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
            End If
            rslt = False
        ElseIf rslt = False Then
            MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveData_read").ToString)
        End If
        ' The version and motor model are restored on failure and also whenever a port is open, so
        ' the connected device's identity is kept even after a successful load.
        If PortOpened = True OrElse rslt = False Then
            ' 失敗したら元に戻す
            GLB_CpuVer = wCpuVer.Clone
            GLB_CpuVerExt = wCpuVerExt.Clone
            GLB_MotModel = wMotModel.Clone
        End If
        '成功したかもしれない
        If rslt = False Then
            WGD.GLB_WaveMC = wWGCOND
            WGD.GLB_WaveMCRef = wWGCONDRef
            GLB_GrpMsrItm = FoundWaveGroup
            WGDAT = WavData
            WGDATRef = WavDataRef
        End If

        If rslt = True Then
            FIL_LoadWaveCond = True
        End If

    End Function

#End Region

#Region "load"
    ''' <summary>
    ''' Same flow as FIL_LoadWaveCond, but without the extension check. An empty name skips the
    ''' load, rslt keeps its default False, and the function returns False.
    ''' </summary>
    Public Function FIL_LoadWaveData(ByRef FName As String) As Boolean
        Dim rslt As Boolean
        Dim wCpuVer() As VerType
        Dim wCpuVerExt() As VerTypeExt
        Dim wMotModel As Glb0.MotType
        Dim wWGCOND As WGD.MesCond
        Dim wWGCONDRef() As WGD.MesCond
        Dim FoundWaveGroup() As TypeGrpMsrItm
        Dim WavData() As WavGrpDat
        Dim WavDataRef(,) As WavGrpDat

        FIL_LoadWaveData = False

        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2


        ' Everything below runs only for a non-empty name, so the snapshot and restore cannot
        ' happen without a load.
        If Not FName = "" Then
            '旧データ退避
            wCpuVer = GLB_CpuVer.Clone
            wCpuVerExt = GLB_CpuVerExt.Clone
            wMotModel = GLB_MotModel.Clone
            wWGCOND = Nothing
            wWGCONDRef = WGD.GLB_WaveMCRef.Clone
            FoundWaveGroup = GLB_GrpMsrItm.Clone
            WavData = WGDAT.Clone
            WavDataRef = WGDATRef.Clone

            wWGCOND = WGD.GLB_WaveMC

            'バージョン初期化 InitializeMnuCpuVerでは不足
            For i As Int32 = 0 To 2        '0～2
                GLB_CpuVer(i).Initialize()
            Next
            For i As Int32 = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next
            GLB_MotModel.Initialize()


            '読み込み用再初期化
            Dim PortOpened As Boolean
            PortOpened = (GLB_Port <> EnumPORTTYPE.NON) '通信開いてるか
            com.ComResume = False
            rslt = FIL_CSVLoadName(FName, False, True, 4)
            If com.ComResume = True Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                End If
                rslt = False
            ElseIf rslt = False Then
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveData_read").ToString)
            End If
            If PortOpened = True OrElse rslt = False Then
                ' 失敗したら元に戻す
                GLB_CpuVer = wCpuVer.Clone
                GLB_CpuVerExt = wCpuVerExt.Clone
                GLB_MotModel = wMotModel.Clone
            End If
            '成功したかもしれない
            If rslt = False Then
                WGD.GLB_WaveMC = wWGCOND
                WGD.GLB_WaveMCRef = wWGCONDRef
                GLB_GrpMsrItm = FoundWaveGroup
                WGDAT = WavData
                WGDATRef = WavDataRef
            End If
        End If

        If rslt = True Then
            FIL_LoadWaveData = True
        End If

    End Function
#End Region


    '-------------------------------------------------------------------------------
    ' 機能: ファイルからのロード
    ' 引数:
    '       FName      As String   'INPUT ファイル名
    '
    ' 返値: Boolean
    '
    ' 機能説明: パラメータ及びマスタデータの読み込み
    '
    Public Function FIL_LoadWaveDataPara(ByRef FName As String, ByRef Convertf As Boolean) As Boolean
        Dim rslt As Boolean
        Dim wCpuVer() As VerType
        Dim wCpuVerExt() As VerTypeExt
        Dim wMotModel As Glb0.MotType
        Dim wWGCOND As WGD.MesCond
        Dim wWGCONDRef() As WGD.MesCond
        Dim FoundWaveGroup() As TypeGrpMsrItm
        Dim WavData() As WavGrpDat
        Dim WavDataRef(,) As WavGrpDat

        ' Backups of the user parameter values and use flags. They are restored only if the load
        ' fails.
        Dim wuse(76, 256) As Double
        Dim wuse_use(76, 256) As Boolean

        FIL_LoadWaveDataPara = False

        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2

        ' An empty name returns False before any global state is touched.
        If FName = "" Then Exit Function

        ' Accepts only the .wgp5 and .wgp6 extensions.
        If Not ((LCase(Microsoft.VisualBasic.Right(FName, 5)) = ".wgp5") Or _
                (LCase(Microsoft.VisualBasic.Right(FName, 5)) = ".wgp6")) Then
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read").ToString)
            Exit Function
        End If


        '旧データ退避
        wCpuVer = GLB_CpuVer.Clone
        wCpuVerExt = GLB_CpuVerExt.Clone
        wMotModel = GLB_MotModel.Clone
        wWGCOND = Nothing
        wWGCONDRef = WGD.GLB_WaveMCRef.Clone
        FoundWaveGroup = GLB_GrpMsrItm.Clone
        WavData = WGDAT.Clone
        WavDataRef = WGDATRef.Clone

        Dim i, j As Int32
        For i = 0 To 76
            For j = 0 To 256
                wuse(i, j) = GLB_user_data(i, j)
                wuse_use(i, j) = GLB_user_use(i, j)
            Next j
        Next i
        wWGCOND = WGD.GLB_WaveMC

        'バージョン初期化 InitializeMnuCpuVerでは不足
        For i = 0 To 2        '0～2
            GLB_CpuVer(i).Initialize()
        Next
        For i = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()

        '読み込み用再初期化
        Dim PortOpened As Boolean
        PortOpened = (GLB_Port <> EnumPORTTYPE.NON)
        com.ComResume = False
        ' When GLB_DEFFIL_SkipPrm is set, fetching master data and clearing the table are skipped
        ' and loading goes straight to the file.
        If Not (GLB_DEFFIL_SkipPrm) Then
            ' With a port open, parameters are received from the device. Otherwise master data
            ' comes from CSV_GetMasterData.
            If PortOpened Then
                rslt = msd_cmd.MSD_RecvPara(False)
                If com.ComResume = True Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                    End If
                    rslt = False
                End If
            Else
                rslt = CSV_GetMasterData(True, False, 0, True, False)
                If rslt = False Then MsgBox(GLB15.rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read").ToString)
            End If
            ' After a successful fetch, the user table is emptied (use False, value -1) so that
            ' only entries present in the file are in use after the load.
            If rslt = True Then
                For i = 0 To 76
                    For j = 0 To 256
                        GLB_user_use(i, j) = False
                        GLB_user_data(i, j) = -1
                    Next j
                Next i
            End If
        Else
            rslt = True
        End If

        If rslt = True Then
            ' The file is read only if the earlier step succeeded, so a failed fetch never reaches
            ' FIL_CSVLoadName.
            rslt = FIL_CSVLoadName(FName, False, True, 4)
            If com.ComResume = True Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                End If
                rslt = False
            ElseIf rslt = False Then
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read").ToString)
            Else
                ' When a measurement item change is pending and enabled, Convertf reports True if
                ' the loaded file does not use the parameter that the change refers to. In every
                ' other case it reports False.
                If GLB_CngMsrItmCount > 0 AndAlso Not GLB_CngMsrItmPara.Disabled Then
                    Convertf = Not GLB_user_use(GLB_CngMsrItmPara.Assort, GLB_CngMsrItmPara.No)
                Else
                    Convertf = False
                End If
            End If
        End If
        If PortOpened = True OrElse rslt = False Then
            ' 失敗したら元に戻す
            GLB_CpuVer = wCpuVer.Clone
            GLB_CpuVerExt = wCpuVerExt.Clone
            GLB_MotModel = wMotModel.Clone

        End If
        '成功したかもしれない
        If rslt = False Then
            WGD.GLB_WaveMC = wWGCOND
            WGD.GLB_WaveMCRef = wWGCONDRef
            GLB_GrpMsrItm = FoundWaveGroup
            WGDAT = WavData
            WGDATRef = WavDataRef
            ' On failure, the whole user table, values and use flags, is copied back from the
            ' backups taken before it was cleared.
            For i = 0 To 76
                For j = 0 To 256
                    GLB_user_use(i, j) = wuse_use(i, j)
                    GLB_user_data(i, j) = wuse(i, j)
                Next j
            Next i
        End If

        If rslt = True Then
            ' The frame type check runs only when com.PTM is exactly 0 and parameters were not
            ' skipped.
            If (com.PTM = 0.0#) And (Not (GLB_DEFFIL_SkipPrm)) Then
                ChkMatchFrameType(GLB_KiSyuMei2, MatchFrameCtrl.Alarm)
            End If

            If Not (GLB_DEFFIL_SkipPrm) Then
                ' Use flags are adjusted last, after a successful load, and the open-port state is
                ' passed in.
                PMT_SetUserUse(PortOpened)
            End If
            FIL_LoadWaveDataPara = True
        End If


    End Function


    '-------------------------------------------------------------------------------
    ' 機能: ファイルへのセーブ
    ' 引数:
    '       FName      As String   'INPUT ファイル名
    '
    ' 返値: Boolean
    '
    ' 機能説明: SBE_SavePara を変形
    '           共通項目の先頭をEnCORDするかしないか
    '
    Public Function FIL_SavePara(ByRef FName As String, _
                                 ByRef DispName As String, _
                                 ByRef EncordChange As Boolean) As Boolean
        ' With On Error Resume Next, failures do not throw. UTY_ErrBox is therefore checked after
        ' opening and after closing to detect them, and the function returns False if either check
        ' reports an error.
        On Error Resume Next
        FIL_SavePara = False

        Dim FP As StreamWriterEx 'ファイルハンドル
        '-- Ver2.04 Add Start
        Dim Mdl As Short

        'ファイルオープン
        FP = FIL_OpenDef(FName, DispName, 6)
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SavePara_Open").ToString) Then Exit Function
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' チェックサム更新
        '-- Ver2.04 Add Start
        Mdl = GLB_Model
        ' For model 23 only, the checksum entries (0,79) and (0,95) are recomputed over ranges
        ' 0–79 and 80–95 before writing, so the saved file holds checksums that match the current
        ' values.
        Select Case Mdl
            Case 23
                GLB_user_data(0, 79) = PMT_CalChkSum(0, 79)
                GLB_user_data(0, 95) = PMT_CalChkSum(80, 95)
        End Select

        'ver
        FIL_PutDef(FP, "MODEL", 0, 0, EncordChange)

        'コメント
        FIL_PutDef(FP, "PARA COMMENT", 0, 4, EncordChange)

        'CPU VER
        FIL_PutDef(FP, "CPU VER", 0, 2, EncordChange)
        'MOTOR MODEL
        FIL_PutDef(FP, "MOTOR MODEL", 0, 0, EncordChange)

        ' Sets the shared GLB_MaxItem itself, not a local copy, so code that runs later sees
        ' 19456. The user data and type records cover entries 0 through 19455.
        GLB_MaxItem = 19456
        FIL_PutDef(FP, "USER DATA", 0, GLB_MaxItem - 1, EncordChange)
        FIL_PutDef(FP, "PARA TYPE", 0, GLB_MaxItem - 1, EncordChange)

        FIL_CloseDef(FP)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' This check after closing catches write or close errors that were skipped by On Error
        ' Resume Next. If none is found, the function returns True.
        If UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SavePara_Write").ToString) Then Exit Function

        FIL_SavePara = True

    End Function

End Module
End Namespace
