' Provides ODBC access to Excel workbooks: opening with either of two Excel drivers, listing
' sheets, selecting a whole sheet, reading rows as string arrays, closing, and converting cell
' text to numbers or trimmed strings. The caller owns the connection, command and reader and
' passes them by reference. The expected order is FIL_XLSOpen, optionally XLSFIL_GetSheetNemeList,
' then FIL_XLSSheetOpen with a command bound to that connection, then FIL_XLSReadFields repeatedly
' until EofFlg is set, and finally FIL_XLSClose.
Namespace Project1
Module XlsFil
    ''' <summary>
    ''' DriverType chooses which driver is tried first, with the other as fallback. On success it is
    ''' set to the driver that opened the file, so the caller can pass it back next time. On failure
    ''' both strings are emptied and DriverType becomes readerr. Any other incoming value, readerr
    ''' included, fails without trying either driver.
    ''' </summary>
    Public Function FIL_XLSOpen(ByRef FName As String, ByRef objConnection As Data.Odbc.OdbcConnection, ByRef DriverName As String, ByRef DriverVersion As String, ByRef DriverType As XlsFieldParser.EnumExcelDriverType) As Boolean
        Dim rc As Boolean = False
        FIL_XLSOpen = False
        '
        Select Case DriverType
            Case XlsFieldParser.EnumExcelDriverType.no_read, XlsFieldParser.EnumExcelDriverType.for2003
                rc = FIL_XLSOpen_for2003(FName, objConnection)
                If (rc = True) Then
                    DriverType = XlsFieldParser.EnumExcelDriverType.for2003
                Else
                    rc = FIL_XLSOpen_for2010(FName, objConnection)
                    If (rc = True) Then
                        DriverType = XlsFieldParser.EnumExcelDriverType.for2010
                    End If
                End If
            Case XlsFieldParser.EnumExcelDriverType.for2010
                rc = FIL_XLSOpen_for2010(FName, objConnection)
                If (rc = True) Then
                    DriverType = XlsFieldParser.EnumExcelDriverType.for2010
                Else
                    rc = FIL_XLSOpen_for2003(FName, objConnection)
                    If (rc = True) Then
                        DriverType = XlsFieldParser.EnumExcelDriverType.for2003
                    End If
                End If
            Case Else
                rc = False
        End Select

        '
        If rc = True Then
            ' Driver and ServerVersion are read only after a successful Open.
            DriverName = objConnection.Driver
            DriverVersion = objConnection.ServerVersion
            FIL_XLSOpen = True
        Else
            DriverName = ""
            DriverVersion = ""
            DriverType = XlsFieldParser.EnumExcelDriverType.readerr
        End If
        '
    End Function
    Private Function FIL_XLSOpen_for2003(ByRef FName As String, ByRef objConnection As Data.Odbc.OdbcConnection) As Boolean
        FIL_XLSOpen_for2003 = False
        '
        'Excel 97-2003 
        Try
            With objConnection
                ' Open errors are caught and logged to the console, and the function returns False
                ' so FIL_XLSOpen can try the other driver.
                .ConnectionString = "Driver={Microsoft Excel Driver (*.xls)};DBQ=" & FName & "; ReadOnly=True"
                .Open()
            End With
        Catch ex As Exception

            Console.WriteLine("Excel open err(old) " & FName)
            Exit Function
        End Try
        FIL_XLSOpen_for2003 = True
        '
    End Function
    Private Function FIL_XLSOpen_for2010(ByRef FName As String, ByRef objConnection As Data.Odbc.OdbcConnection) As Boolean
        FIL_XLSOpen_for2010 = False
        '
        'Excel 2007 or later (.xlsx, .xlsm, .xlsb)
        Try
            With objConnection
                ' The newer driver accepts xls as well as xlsx, xlsm and xlsb files.
                .ConnectionString = "Driver={Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)};DBQ=" & FName & "; ReadOnly=True"
                .Open()
            End With
        Catch ex As Exception
            Console.WriteLine("Excel open err " & FName)
            Exit Function
        End Try
        FIL_XLSOpen_for2010 = True
        '
    End Function

    Public Function FIL_XLSClose(ByRef objConnection As Data.Odbc.OdbcConnection, ByRef objDataReader As Data.Odbc.OdbcDataReader) As Boolean
        FIL_XLSClose = False
        '
        Try
            ' Each close has its own Try, so a reader failure does not stop the connection from
            ' closing. The result is always True.
            If objDataReader IsNot Nothing AndAlso objDataReader.IsClosed = False Then
                objDataReader.Close()
            End If
        Catch ex As Exception

        End Try
        Try
            With objConnection
                If .State <> ConnectionState.Closed Then
                    .Close()
                End If
            End With
        Catch ex As Exception

        End Try
        FIL_XLSClose = True
        '
    End Function
    '    
    Public Function FIL_XLSSheetOpen(ByRef SheetNeme As String, ByRef objCommand As Data.Odbc.OdbcCommand, ByRef objDataReader As Data.Odbc.OdbcDataReader) As Boolean
        FIL_XLSSheetOpen = False
        'データセット作成
        Try
            With objCommand
                ' The "$" suffix addresses a worksheet as a table, so "Data" becomes [Data$]. On
                ' failure a message box is shown, the reader is closed and False is returned.
                .CommandText = "Select * FROM [" & SheetNeme & "$]"
                objDataReader = .ExecuteReader
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
            If objDataReader IsNot Nothing AndAlso objDataReader.IsClosed = False Then
                objDataReader.Close()
            End If
            Exit Function
        End Try
        FIL_XLSSheetOpen = True
    End Function
    ''' <summary>
    ''' Each call consumes one row. Null cells become "" and other values use ToString, so a row a,
    ''' null, 5 yields {"a","","5"}. A missing or closed reader, or reading past the last row,
    ''' yields the single element "CSV END" with EofFlg True, and the reader is closed at the end.
    ''' Exceptions are swallowed, leaving EofFlg unchanged.
    ''' </summary>
    Public Function FIL_XLSReadFields(ByRef objDataReader As Data.Odbc.OdbcDataReader, ByRef EofFlg As Boolean) As String()
        '1件読む
        Dim p As Integer
        Dim e_list As New List(Of String)
        '
        Try
            If objDataReader Is Nothing OrElse objDataReader.IsClosed = True Then
                e_list.Add("CSV END")
                EofFlg = True

            ElseIf objDataReader.Read() = True Then
                For p = 0 To objDataReader.FieldCount - 1
                    If objDataReader.IsDBNull(p) Then
                        e_list.Add("")
                    Else
                        e_list.Add(objDataReader.GetValue(p).ToString)
                    End If
                Next
                EofFlg = False
            Else
                objDataReader.Close()
                e_list.Add("CSV END")
                EofFlg = True
            End If
        Catch ex As Exception
        End Try
        Return e_list.ToArray

    End Function
    Public Function XLSFIL_GetSheetNemeList(ByRef SheetNemeList As List(Of String), ByRef objConnection As Data.Odbc.OdbcConnection) As Boolean
        Dim rc As Boolean = False
        '
        SheetNemeList = New List(Of String)
        '
        Dim xlsFileTable As DataTable
        Dim i As Integer
        Dim SheetName As String
        '
        xlsFileTable = objConnection.GetSchema("Tables")
        For i = 0 To xlsFileTable.Rows.Count - 1
            SheetName = xlsFileTable.Rows(i)("TABLE_NAME").ToString()
            ' Only names ending in "$" or "'" are kept. Every "$" and "'" is removed, not just
            ' trailing ones, so 'My Sheet$' becomes My Sheet.
            If SheetName.EndsWith("$") Or SheetName.EndsWith("'") Then
                SheetName = SheetName.Replace("$", "")
                SheetName = SheetName.Replace("'", "")
                SheetNemeList.Add(SheetName)
            End If
        Next i
        rc = True
        Return rc
    End Function
    Function XLSFIL_GetVal(ByRef S As String) As Object
        Dim rc As Object = 0
        Dim rc_str As String
        Dim HexFlg As Boolean = False
        XLSFIL_GetVal = 0


        ' The length must exceed 2, so a bare "0x" is not treated as hex.
        If S.Length > 2 Then
            rc_str = S.Substring(0, 2)
            If rc_str = "0x" OrElse rc_str = "0X" Then
                HexFlg = True
            End If
        End If

        Try
            If (HexFlg = True) Then
                ' S is ByRef, so the caller's string is rewritten as well. "0x1F" becomes "&H1F",
                ' and Val returns 31.
                S = "&H" & Mid(S, 3)
                rc = Val(S)
            ElseIf IsNumeric(S) Then
                ' Text containing the decimal separator becomes a Double, otherwise an Integer:
                ' "12" gives 12, and "1.5" gives 1.5 when the separator is ".". A CInt overflow is
                ' caught, logged and returns 0.
                If InStr(S, GLB15.DecimalSeparator) > 0 Then
                    rc = CDbl(S)
                Else
                    rc = CInt(S)
                End If
            Else
                ' Non-numeric text is logged as a warning and yields 0.
                FrmLog.log(rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown") & S, FrmLog.MsgKind.M_WAR)
            End If
        Catch ex As Exception

            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown") & S, FrmLog.MsgKind.M_WAR)
            rc = 0
        End Try
        '
        XLSFIL_GetVal = rc
    End Function
    ''' <summary>
    ''' Trims leading and trailing whitespace only.
    ''' </summary>
    Public Function XLSFIL_GetStr(ByRef S As String) As String
        Dim rc As String
        '
        rc = S.Trim
        '
        XLSFIL_GetStr = rc
    End Function
End Module
End Namespace
