Option Strict Off
Option Explicit On
Imports System.Text
Namespace Project1
''' <summary>
''' Intel HEX records: ":LLAAAATT" then LL data bytes and a checksum, all in hexadecimal. A record
''' carries recode_no 16-bit items (most significant byte first, so LL = 2 * recode_no) at address
''' addressH * 256 + addressL; type 0 is data, type 1 ends the file. The older series keep their
''' waveform files (gh_open) and parameter files (IHX_Load / IHX_Save) in this form.
''' </summary>
Module Ihx

    Public Structure INTEL
        Dim addressH As Short
        Dim addressL As Short
        Dim recode_no As Short
        Dim recode_TYPE As Short
        ''' <summary>0: no error; 1: not a record (read fail); 2: bad checksum or length (read error).</summary>
        Dim error_Renamed As Short
        <VBFixedArray(127)> Dim recode_data() As Integer
        Public Sub Initialize()
            ReDim recode_data(127)
        End Sub
    End Structure

    ''' <summary>Two bytes of a reply, least significant first, as a signed 16-bit value.</summary>
    Public Function ctoh(ByVal L As Byte, ByVal H As Byte) As Short
        Return UTY_BtoS(H, L)
    End Function

    ''' <summary>Writes Rec as one record line.</summary>
    Public Sub IHX_WriteOneLine(ByVal io As StreamWriterEx, ByRef Rec As INTEL)
        If Rec.recode_data Is Nothing Then Rec.Initialize()
        Dim n As Integer = If(Rec.recode_TYPE = 0, Rec.recode_no, 0)
        Dim b As New List(Of Byte) From {CByte(n * 2), CByte(Rec.addressH And &HFF), CByte(Rec.addressL And &HFF), CByte(Rec.recode_TYPE)}
        For i As Integer = 0 To n - 1
            Dim v As Integer = Rec.recode_data(i) And &HFFFF
            b.Add(CByte(v \ 256))
            b.Add(CByte(v Mod 256))
        Next
        Dim sum As Integer = 0
        Dim line As New StringBuilder(":")
        For Each x As Byte In b
            sum += x
            line.Append(x.ToString("X2"))
        Next
        line.Append(CByte((256 - (sum And &HFF)) And &HFF).ToString("X2"))
        io.PrintLine(line.ToString())
    End Sub

    ''' <summary>
    ''' Reads the next record into Rec, its data bytes also into Raw. True for a data record; False
    ''' at the end record or end of file (error_Renamed 0) and for a bad line (1 or 2).
    ''' </summary>
    Public Function IHX_ReadOneLine(ByVal io As StreamReaderEx, ByRef Rec As INTEL, ByRef Raw() As Object) As Boolean
        If Rec.recode_data Is Nothing Then Rec.Initialize()
        Rec.error_Renamed = 0
        Dim line As String = ""
        Do While line = "" AndAlso Not io.EndOfStream
            line = Trim(io.ReadLine())
        Loop
        If line = "" Then Return False
        If Left(line, 1) <> ":" OrElse (Len(line) Mod 2) <> 1 OrElse Len(line) < 11 Then
            Rec.error_Renamed = 1
            Return False
        End If
        Dim b((Len(line) - 1) \ 2 - 1) As Byte
        Dim sum As Integer = 0
        For i As Integer = 0 To b.Length - 1
            If Not Byte.TryParse(Mid(line, 2 + i * 2, 2), Globalization.NumberStyles.HexNumber, Nothing, b(i)) Then
                Rec.error_Renamed = 1
                Return False
            End If
            sum += b(i)
        Next
        If (sum And &HFF) <> 0 OrElse b(0) + 5 <> b.Length OrElse (b(0) Mod 2) <> 0 Then
            Rec.error_Renamed = 2
            Return False
        End If
        Rec.addressH = b(1)
        Rec.addressL = b(2)
        Rec.recode_TYPE = b(3)
        Rec.recode_no = b(0) \ 2
        For i As Integer = 0 To b(0) - 1
            If Raw IsNot Nothing AndAlso i <= UBound(Raw) Then Raw(i) = b(4 + i)
        Next
        For i As Integer = 0 To Rec.recode_no - 1
            Rec.recode_data(i) = UTY_BtoS(b(4 + i * 2), b(5 + i * 2))
        Next
        Return Rec.recode_TYPE = 0
    End Function

    ''' <summary>
    ''' Saves every parameter in use, one record each: address class * 512 + number, the 32-bit
    ''' value as two items, high first.
    ''' </summary>
    Public Function IHX_Save(ByRef FName As String) As Boolean
        Dim rec As New INTEL()
        rec.Initialize()
        Try
            Using io As New StreamWriterEx(FName, False, Encoding.ASCII)
                For c As Integer = 0 To GLB_ParaX
                    For n As Integer = 0 To GLB_ParaY
                        If GLB_user_use(c, n) Then
                            Dim a As Integer = c * 512 + n
                            Dim v As Integer = CInt(GLB_user_data(c, n))
                            rec.addressH = CShort(a \ 256)
                            rec.addressL = CShort(a Mod 256)
                            rec.recode_TYPE = 0
                            rec.recode_no = 2
                            rec.recode_data(0) = (v >> 16) And &HFFFF
                            rec.recode_data(1) = v And &HFFFF
                            IHX_WriteOneLine(io, rec)
                        End If
                    Next
                Next
                rec.recode_TYPE = 1
                IHX_WriteOneLine(io, rec)
            End Using
            Return True
        Catch ex As Exception
            FrmLog.log("IHX_Save:" & ex.Message, 1)
            Return False
        End Try
    End Function

    ''' <summary>Loads a file that IHX_Save wrote; each record read puts its parameter in use. False on a bad record.</summary>
    Public Function IHX_Load(ByRef FName As String) As Boolean
        Dim rec As New INTEL()
        rec.Initialize()
        Try
            Using io As New StreamReaderEx(FName, Encoding.ASCII)
                Do While IHX_ReadOneLine(io, rec, Nothing)
                    If rec.recode_no < 2 Then Return False
                    Dim a As Integer = rec.addressH * 256 + rec.addressL
                    Dim c As Integer = a \ 512
                    Dim n As Integer = a Mod 512
                    If c > GLB_ParaX OrElse n > GLB_ParaY Then Return False
                    GLB_user_data(c, n) = ((rec.recode_data(0) And &HFFFF) << 16) Or (rec.recode_data(1) And &HFFFF)
                    GLB_user_use(c, n) = True
                Loop
                Return rec.error_Renamed = 0
            End Using
        Catch ex As Exception
            FrmLog.log("IHX_Load:" & ex.Message, 1)
            Return False
        End Try
    End Function

End Module
End Namespace
