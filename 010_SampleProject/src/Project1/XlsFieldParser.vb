' Reads rows from spreadsheet sheets over ODBC, one sheet after another. XLSOpen opens the
' connection through XlsFil. GetSheetNemeList loads the sheet names and binds the command to that
' connection. Each GetDataDiscernment call then opens the next sheet, and ReadFields returns its
' rows until EndOfData turns True; Close releases the connection and reader. The calls must follow
' that order, because the sheet list and the command's connection are only set in
' GetSheetNemeList.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace Project1
Public Class XlsFieldParser

    Public Enum EnumExcelDriverType
        no_read = 0
        for2003 = 1
        for2010 = 2
        readerr = 3
    End Enum

    Private objConnection As New OdbcConnection
    Private objCommand As New OdbcCommand
    Private objDataReader As OdbcDataReader = Nothing

    Private SheetNemeList As List(Of String)


    ''' <summary>
    ''' Index of the current sheet in SheetNemeList; -1 means none is open yet, so the first
    ''' GetDataDiscernment moves it to 0.
    ''' </summary>
    Private nCount As Integer

    ''' <summary>
    ''' Set False when a sheet opens; ReadFields passes it to FIL_XLSReadFields together with the
    ''' reader.
    ''' </summary>
    Private EofFlg As Boolean = True

    Public Sub New()
        Me.nCount = -1
    End Sub

    Public ReadOnly Property EndOfData() As Boolean
        Get
            Return Me.EofFlg

        End Get

    End Property

    Private DriverName As String = ""
    Private DriverVersion As String = ""

    Public ReadOnly Property DllName As String
        Get
            Return Me.DriverName
        End Get
    End Property

    Public ReadOnly Property DllVer As String
        Get
            Return Me.DriverVersion
        End Get
    End Property

    Public Function XLSOpen(ByVal FName As String) As Boolean

        Dim result As Boolean = False

        ' Static keeps the driver type across calls on this instance; a readerr value is set back
        ' to no_read before the next open attempt.
        Static excelDriveVerType As EnumExcelDriverType = EnumExcelDriverType.no_read
        If excelDriveVerType = EnumExcelDriverType.readerr Then
            excelDriveVerType = EnumExcelDriverType.no_read
        End If
        If XlsFil.FIL_XLSOpen(FName, Me.objConnection, Me.DriverName, Me.DriverVersion, excelDriveVerType) Then 'OLEDB Open

            result = True

        End If

        Return result

    End Function

    Public Function GetSheetNemeList() As Boolean

        Dim result As Boolean = False

        If XlsFil.XLSFIL_GetSheetNemeList(Me.SheetNemeList, Me.objConnection) Then 'シート名を読み込める

            '読み込むシート位置による
            Me.nCount = -1    'YYloopのインディックス

            Me.objCommand.Connection = Me.objConnection

            result = True

        End If

        Return result
    End Function


    Public Function GetDataDiscernment() As String

        Dim result As String = ""

        ' Returns the sheet name, "" if that sheet fails to open, or "CSV END" once every sheet
        ' has been used. An open reader is closed first, since every sheet reuses the same command
        ' and connection.
        Me.nCount += 1

        If Me.SheetNemeList.Count > Me.nCount Then

            Dim sheetNeme As String = Me.SheetNemeList(Me.nCount)

            If Me.objDataReader IsNot Nothing Then 'Open中

                If Me.objDataReader.IsClosed = False Then

                    Me.objDataReader.Close()

                End If

            End If

            If XlsFil.FIL_XLSSheetOpen(sheetNeme, Me.objCommand, Me.objDataReader) Then 'Sheet Open

                Me.EofFlg = False

                result = sheetNeme

            End If

        Else

            result = "CSV END"

        End If

        Return result

    End Function


    Public Function ReadFields() As String()
        Return XlsFil.FIL_XLSReadFields(Me.objDataReader, Me.EofFlg)
    End Function


    Public Sub Close()

        XlsFil.FIL_XLSClose(Me.objConnection, Me.objDataReader)

    End Sub


    Public Sub Dispose()

    End Sub


End Class

End Namespace
