' Loads fit-gain rows and gantry object lists from CSV or XLS files into the shared Glb0 globals.
' GetFGData receives one row that has already been split, plus the name of its group. A header row
' such as ACCEL INDEX, FITGAIN SETTING or COND HEADER starts a new entry in a Glb0 list, and other
' rows are appended to the most recently started entry, so header rows must come before their data
' rows. FIL_CSVLoadObjList_Gantry opens a file, walks it group by group, and passes each non-blank
' row to LoadGetObjData_Gantry with the current group name. Option Strict Off is what allows the
' reader to be held as Object and called late-bound, whichever parser type it is.
Option Strict Off
Option Explicit On

Imports System.Text

Namespace Project1
Partial Module CsvFil

    '******************************************************************************
    'CsvFile       :GetFGData
    'Function      :FitGain Data Load
    'Argument      :String:DataType String():GetItem Short:i
    'Return        :True:OK False:NG
    'Serial Out    :
    'Serial In     :
    'Master        :
    'Remarks       :
    'Creation date :2017/05/10()
    'Update        :
    '******************************************************************************
    Private Function GetFGData(ByVal DataType As String, ByRef GetItem() As String, ByRef i As Short) As Boolean

        ' Returns True when the row was accepted, or when DataType matched no case. Any Exit Try
        ' skips the final assignment, so the result stays False. Any exception, such as an index
        ' past the end of GetItem or indexing a list that has no entry yet, is caught and also
        ' yields False. The i argument is not read here.
        Dim j As Integer
        Dim PItem As Integer      'Pin ItemCount
        Dim ipitem As Integer     'Pin ItemCount

        Dim Num As Double
        Dim TempVal As List(Of Double)

        GetFGData = False
        Try
            ' PItem is the last valid index, so the loops cover every field. An empty array gives
            ' -1, and the For loops then run zero times.
            PItem = GetItem.Length - 1

            Select Case DataType

                'FITGAIN Condition
                Case "FITGAIN COND"
                    ' Fewer than 9 fields rejects the row. With 9 to 11 fields the later positions
                    ' are never reached, so InputLevel is set only when a twelfth field exists.
                    If GetItem.Length < 9 Then
                        Exit Try
                    End If
                    For j = 0 To PItem
                        Select Case j
                            ' Positions 9 and 10 fall into this empty case and are skipped.
                            Case 9, 10
                            Case 0 'Pattern
                                ' Each field is stored only when IsNumeric accepts it, so a blank
                                ' or text cell leaves the earlier value in GLB_Load_FG_COND. CInt
                                ' rounds fractions to the nearest even integer, so 2.5 becomes 2
                                ' and 3.5 becomes 4.
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.Pattern = CInt(GetItem(j))
                                End If
                            Case 1 'Speed
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.Speed = CInt(GetItem(j))
                                End If
                            Case 2 'Input
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.INP = CInt(GetItem(j))
                                End If
                            Case 3 'Level
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.Level = CInt(GetItem(j))
                                End If
                            Case 4 'IniRig
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.IniRig = CInt(GetItem(j))
                                End If
                            Case 5 'IniMode
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.IniMode = CInt(GetItem(j))
                                End If
                            Case 6 'OverShoot
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.Over = CInt(GetItem(j))
                                End If
                            Case 7 'StabTime
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.StabTime = CInt(GetItem(j))
                                End If
                            Case 8 'Index
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.IndexCount = CInt(GetItem(j))
                                End If
                            Case 11 'Input level
                                If IsNumeric(GetItem(j)) = True Then
                                    Glb0.GLB_Load_FG_COND.InputLevel = CInt(GetItem(j))
                                End If
                        End Select
                    Next

                    'Save Parameter
                Case "FITGAIN SAVE PARAMETER"
                    Dim Data As New Glb0.Para
                    ' GetCnt counts how many of the two key fields were numeric, and the entry is
                    ' added only when both were. For example, "3,abc" gives a count of 1, so the
                    ' row is rejected with False and nothing is added.
                    Dim GetCnt As Integer = 0

                    Data = New Glb0.Para
                    For j = 0 To PItem

                        Select Case j
                            Case 0
                                If IsNumeric(GetItem(j)) = True Then
                                    Data.assortment = CInt(GetItem(j))
                                    GetCnt += 1
                                End If
                            Case 1
                                If IsNumeric(GetItem(j)) = True Then
                                    Data.no = CInt(GetItem(j))
                                    GetCnt += 1
                                End If
                        End Select
                    Next
                    If GetCnt <> 2 Then
                        Exit Try
                    End If

                    Glb0.GLB_Load_FG_SAVEPARA.Add(Data)

                    'FitGainDATA
                Case "FITGAIN DATA"
                    ' ipitem points at the last entry started by an ACCEL INDEX row. With no such
                    ' entry yet it is -1, so indexing it below throws and the Catch turns that
                    ' into False.
                    ipitem = Glb0.GLB_Load_FG_DATA.Count - 1
                    ' An ACCEL INDEX row opens a new block. GetItem(1) must exist or the access
                    ' throws, and Index1 is set only if that field is numeric.
                    If GetItem(0) = "ACCEL INDEX" Then
                        Dim Data As New Glb0.Load_FG_DATALIST

                        Data = New Glb0.Load_FG_DATALIST
                        Data.Initialize()

                        If IsNumeric(GetItem(1)) = True Then
                            Data.Index1 = CInt(GetItem(1))
                        End If

                        Glb0.GLB_Load_FG_DATA.Add(Data)

                    Else
                        ' Data rows are refused while the current block's Index1 still equals -1.
                        If Glb0.GLB_Load_FG_DATA(ipitem).Index1 = -1 Then
                            Exit Try
                        End If

                        ' Every field, including the first, becomes one Double, and unparsable
                        ' cells become 0. For example, the row "1.5,x,3" is stored as 1.5, 0, 3.
                        TempVal = New List(Of Double)
                        For j = 0 To PItem
                            If Double.TryParse(GetItem(j), Num) Then
                                TempVal.Add(Num)
                            Else
                                TempVal.Add(0)
                            End If
                        Next
                        ' The whole row becomes one element of Datas, so a block ends up as a list
                        ' of rows in file order.
                        Glb0.GLB_Load_FG_DATA(ipitem).Datas.Add(TempVal)
                    End If

                Case "FITGAIN DATA RIGIDITY"
                    ipitem = Glb0.GLB_Load_FG_DATARIG.Count - 1
                    If GetItem(0) = "ACCEL INDEX" Then
                        ' This ACCEL INDEX row fills the shared GLB_Load_FG_SelectAccel list from
                        ' field 1 onward; the RESPONSE case appends to the same list. Numeric
                        ' cells are passed as read, and other cells as 0.
                        For j = 1 To PItem
                            If IsNumeric(GetItem(j)) = True Then
                                Glb0.GLB_Load_FG_SelectAccel.Add(GetItem(j))
                            Else
                                Glb0.GLB_Load_FG_SelectAccel.Add(0)
                            End If
                        Next
                    ElseIf GetItem(0) = "FITGAIN SETTING" Then
                        Dim Data As New Glb0.Load_FG_DATALIST
                        ' A FITGAIN SETTING row needs at least the label plus Index1 and Index2.
                        If GetItem.Length < 3 Then
                            Exit Try
                        End If

                        Data = New Glb0.Load_FG_DATALIST
                        Data.Initialize()
                        For j = 1 To PItem
                            Select Case j
                                Case 1
                                    If IsNumeric(GetItem(j)) = True Then
                                        Data.Index1 = CInt(GetItem(j))
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(j)) = True Then
                                        Data.Index2 = CInt(GetItem(j))
                                    End If
                            End Select
                        Next
                        Glb0.GLB_Load_FG_DATARIG.Add(Data)

                    Else
                        ' Or evaluates both sides. If either index still equals -1, the data row
                        ' is refused.
                        If Glb0.GLB_Load_FG_DATARIG(ipitem).Index1 = -1 Or Glb0.GLB_Load_FG_DATARIG(ipitem).Index2 = -1 Then
                            Exit Try
                        End If

                        TempVal = New List(Of Double)
                        For j = 0 To PItem
                            If Double.TryParse(GetItem(j), Num) Then
                                TempVal.Add(Num)
                            Else
                                TempVal.Add(0)
                            End If
                        Next
                        Glb0.GLB_Load_FG_DATARIG(ipitem).Datas.Add(TempVal)
                    End If

                Case "FITGAIN DATA RESPONSE"
                    ipitem = Glb0.GLB_Load_FG_DATARES.Count - 1
                    If GetItem(0) = "ACCEL INDEX" Then
                        For j = 1 To PItem
                            If IsNumeric(GetItem(j)) = True Then
                                Glb0.GLB_Load_FG_SelectAccel.Add(GetItem(j))
                            Else
                                Glb0.GLB_Load_FG_SelectAccel.Add(0)
                            End If
                        Next
                    ElseIf GetItem(0) = "FITGAIN SETTING" Then
                        Dim Data As New Glb0.Load_FG_DATALIST
                        ' At least four fields are required, covering Index1 to Index3. Index4 is
                        ' read only if a fifth field exists, and unlike the others it keeps
                        ' fractions because it uses CDbl.
                        If GetItem.Length < 4 Then
                            Exit Try
                        End If

                        Data = New Glb0.Load_FG_DATALIST
                        Data.Initialize()
                        For j = 1 To PItem
                            Select Case j
                                Case 1
                                    If IsNumeric(GetItem(j)) = True Then
                                        Data.Index1 = CInt(GetItem(j))
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(j)) = True Then
                                        Data.Index2 = CInt(GetItem(j))
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(j)) = True Then
                                        Data.Index3 = CInt(GetItem(j))
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(j)) = True Then
                                        Data.Index4 = CDbl(GetItem(j))
                                    End If
                            End Select
                        Next
                        Glb0.GLB_Load_FG_DATARES.Add(Data)
                    Else
                        ' Data rows need all three integer indices set. Index4 is not checked.
                        If Glb0.GLB_Load_FG_DATARES(ipitem).Index1 = -1 Or Glb0.GLB_Load_FG_DATARES(ipitem).Index2 = -1 Or Glb0.GLB_Load_FG_DATARES(ipitem).Index3 = -1 Then
                            Exit Try
                        End If

                        TempVal = New List(Of Double)
                        For j = 0 To PItem
                            If Double.TryParse(GetItem(j), Num) Then
                                TempVal.Add(Num)
                            Else
                                TempVal.Add(0)
                            End If
                        Next
                        Glb0.GLB_Load_FG_DATARES(ipitem).Datas.Add(TempVal)

                    End If
                Case "FITGAIN EXTCOND"

                    ' A COND HEADER row starts a new pack whose Header is the second field as
                    ' written. Later condition rows go into the Datalist of the newest pack.
                    If GetItem(0) = "COND HEADER" Then
                        Dim SetData As New Glb0.Load_FG_EXTCOND_PACK
                        SetData = New Glb0.Load_FG_EXTCOND_PACK
                        SetData.Initialize()

                        SetData.Header = GetItem(1)
                        Glb0.GLB_Load_FG_EXTCOND.Add(SetData)

                    Else

                        ' Condition rows need six fields, mapped by position to No, Index, Ext,
                        ' Sort, RestVal and RestCond. Extra fields are ignored, and non-numeric
                        ' ones keep the value Initialize gave.
                        If GetItem.Length < 6 Then
                            Exit Try
                        End If

                        ' This is computed after the length check. If no COND HEADER has been read
                        ' yet it is -1, so the Add below throws and the function returns False.
                        ipitem = Glb0.GLB_Load_FG_EXTCOND.Count - 1

                        Dim SetData As New Glb0.Load_FG_EXTCOND
                        SetData = New Glb0.Load_FG_EXTCOND
                        SetData.Initialize()

                        For j = 0 To PItem
                            Select Case j
                                Case 0
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.No = CInt(GetItem(j))
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Index = CInt(GetItem(j))
                                    End If
                                Case 2
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Ext = CInt(GetItem(j))
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Sort = CInt(GetItem(j))
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.RestVal = CInt(GetItem(j))
                                    End If

                                Case 5
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.RestCond = CInt(GetItem(j))
                                    End If

                            End Select
                        Next

                        Glb0.GLB_Load_FG_EXTCOND(ipitem).Datalist.Add(SetData)

                    End If

                Case "FITGAIN EXTDATA"
                    If GetItem(0) = "COND HEADER" Then
                        Dim SetData As New Glb0.Load_FG_EXTDATA_PACK
                        SetData = New Glb0.Load_FG_EXTDATA_PACK
                        SetData.Initialize()

                        SetData.Header = GetItem(1)
                        Glb0.GLB_Load_FG_EXTDATA.Add(SetData)

                    Else

                        ' EXTDATA rows need seven fields, mapped to Rigidity, Mode, Response and
                        ' Index1 to Index4. As with EXTCOND, they need an earlier COND HEADER
                        ' pack.
                        If GetItem.Length < 7 Then
                            Exit Try
                        End If

                        ipitem = Glb0.GLB_Load_FG_EXTDATA.Count - 1

                        Dim SetData As New Glb0.Load_FG_EXTDATA
                        SetData = New Glb0.Load_FG_EXTDATA
                        SetData.Initialize()

                        For j = 0 To PItem
                            Select Case j
                                Case 0   'rigidity
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Rigidity = CInt(GetItem(j))
                                    End If
                                Case 1   'mode
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Mode = CInt(GetItem(j))
                                    End If
                                Case 2   'response
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Response = CInt(GetItem(j))
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Index1 = CInt(GetItem(j))
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Index2 = CInt(GetItem(j))
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Index3 = CInt(GetItem(j))
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(j)) = True Then
                                        SetData.Index4 = CInt(GetItem(j))
                                    End If
                            End Select
                        Next

                        Glb0.GLB_Load_FG_EXTDATA(ipitem).Datalist.Add(SetData)
                    End If
            End Select

            ' This line is also reached when DataType matches no case, so unknown groups are
            ' accepted without storing anything.
            GetFGData = True
        Catch ex As Exception
            GetFGData = False
        End Try

    End Function

    '******************************************************************************
    'CsvFile		:FIL_CSVLoadObjList_Gantry	
    'Function	    :Gantry Csv Load
    'Argument	    :String:LoadFileName
    'Return		    :True/False
    'Serial Out	    :
    'Serial In	    :
    'Master     	:
    'Remarks	    :
    'Creation date	:2015/02/04()
    'Update		    :
    '******************************************************************************
    Public Function FIL_CSVLoadObjList_Gantry(ByRef FName As String) As Boolean
        ' Returns False when a missing file cannot be resolved by GLB_ReGetDefFilePath, when the
        ' open or sheet listing fails, or when a CSV's first row is not ObjectData. Once a reader
        ' is created, Finally closes it on every path.
        Dim ItemStr As String
        Dim GetItem() As String
        ' Held as Object so the same late-bound calls, such as Close, Dispose and the
        ' parser-specific reads, work for either XlsFieldParser or StreamReaderEx.
        Dim csrfile As Object = Nothing
        Dim ft As ExcelFileType
        Dim DataType As String
        ' num is passed to LoadGetObjData_Gantry for every row without being set here.
        Dim num As Integer

        FIL_CSVLoadObjList_Gantry = False
        Try
            ' Err is cleared first because later steps test Err.Number instead of relying only on
            ' exceptions.
            Err.Clear()

            If My.Computer.FileSystem.FileExists(FName) = False Then
                ' When the path does not exist, GLB_ReGetDefFilePath is consulted with FName. The
                ' load is logged as failed and stops only if it returns False.
                If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                    My.Forms.FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
            End If

            ' The extension alone picks the reader. Names that UTY_CheckXlsExtension accepts use
            ' the XLS parser, and everything else is read as text CSV.
            If uty.UTY_CheckXlsExtension(FName) = True Then
                ft = ExcelFileType.Xls
            Else
                ft = ExcelFileType.Csv
            End If


            If ft = ExcelFileType.Xls Then
                csrfile = New XlsFieldParser
                If csrfile.XLSOpen(FName) = False Then
                    Exit Function
                End If

                If csrfile.GetSheetNemeList = False Then
                    Exit Function
                End If
            Else
                ' The CSV text encoding is named by the EncordName resource string.
                csrfile = New StreamReaderEx(FName, Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            End If


            If Err.Number <> 0 Then
                My.Forms.FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            End If

            My.Forms.FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)

            ' XLS input is taken to be object data without reading a header. CSV input must start
            ' with a row whose first field is ObjectData, or nothing is loaded.
            If ft = ExcelFileType.Xls Then
                DataType = "ObjectData"
            Else
                GetItem = GetDiscernmentPinAssign(csrfile)
                If GetItem(0) <> "ObjectData" Then
                    Exit Function
                End If
                DataType = GetItem(0)
            End If
            'Header Read
            If Err.Number <> 0 Then
                Exit Function
            End If

            ' The gantry globals are reset only after the file has opened and its header was
            ' checked, so a file rejected before this point leaves the earlier gantry data
            ' untouched.
            Glb0.GLB_GANTRY_Set_Count2 = 0
            ReDim Glb0.GLB_GANTRY_Set2(0)
            Glb0.GLB_GANTRY_Validtype = -1

            'ReadFile
            ItemStr = ""
            ' ItemStr records how the inner loop ended: E for a group END, CE for CSV END, F for a
            ' HOME OFFSET SET or GANTRY SET row. An empty value or E makes the next pass read a
            ' new group name, F reuses the name taken from that row, and CE stops the loop.
            Do While 1
                ' F skips reading a group name because the marker row already supplied DataType.
                If (ItemStr = "F") Then
                Else
                    If (ItemStr = "CE") Then
                        Exit Do
                    End If
                    If ft = ExcelFileType.Xls Then
                        ' For XLS the parser returns the next group name itself. For CSV the name
                        ' is the first field of the next row.
                        DataType = csrfile.GetDataDiscernment()
                    Else
                        GetItem = GetDiscernmentPinAssign(csrfile)
                        DataType = GetItem(0)
                    End If
                    ' CSV END in place of a group name, or an error during the read, ends the
                    ' walk, and the function still returns True.
                    If Err.Number <> 0 OrElse DataType = "CSV END" Then
                        Exit Do
                    End If
                End If

                My.Forms.FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & DataType, 1)
                ItemStr = ""
                ' Reads rows of the current group until a marker row ends it.
                Do While 1

                    If ft = ExcelFileType.Xls Then
                        GetItem = csrfile.ReadFields()
                    Else
                        GetItem = GetDiscernmentPinAssign(csrfile)
                    End If

                    Select Case GetItem(0)

                        Case "END"
                            ItemStr = "E"
                            Exit Do

                        Case "CSV END"
                            ItemStr = "CE"
                            Exit Do

                        ' These rows end the current group and also start a new one named by the
                        ' row, without a separate header read.
                        Case "HOME OFFSET SET", "GANTRY SET"
                            ItemStr = "F"
                            DataType = GetItem(0)
                            Exit Do

                        Case Else

                            ' Rows whose first field is blank or only spaces are skipped. Every
                            ' other row, including its first field, goes to LoadGetObjData_Gantry
                            ' under the current DataType.
                            If Trim(GetItem(0)).Length > 0 Then
                                'Data Get
                                LoadGetObjData_Gantry(GetItem, num, DataType)
                            End If
                            ' An error from the row handler ends this group with ItemStr empty.
                            ' The outer loop then reads the next group name, and its Err test
                            ' decides whether to continue.
                            If Err.Number <> 0 Then
                                Exit Do
                            End If

                    End Select
                Loop
                ' For XLS a CSV END row does not stop the load: CE is cleared and the outer loop
                ' asks the parser for the next group name. Only that name being CSV END, or an
                ' error, ends an XLS load.
                If ft = ExcelFileType.Xls Then
                    If ItemStr = "CE" Then
                        ItemStr = ""
                    End If
                End If
            Loop
            FIL_CSVLoadObjList_Gantry = True

        Catch ex As Exception
            ' Any exception returns False, and Finally still closes the reader.
            Return False
        Finally
            ' csrfile is Nothing when the failure came before a reader was created, for example a
            ' missing file.
            If IsNothing(csrfile) = False Then
                csrfile.Close()
                csrfile.Dispose()
            End If
        End Try
        ' Reached only when the Try block completes without Exit Function or an exception.
        FIL_CSVLoadObjList_Gantry = True
    End Function
End Module
End Namespace
