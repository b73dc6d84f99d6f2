Imports System
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports ParameterConverter
Imports Xunit

''' <summary>
''' Tests of the parameter converter on the definitions shipped under def beside the test output.
''' Each test builds its input file in memory.
''' </summary>
Public Class ConversionTests

    ' The program's My.Application, which the converter classes read the definitions from.
    Private Shared ReadOnly App As Object = GetType(A4DefFile).Assembly.GetType("ParameterConverter.My.MyProject") _
        .GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)

    ' Loads the shipped definition and an old-series file whose parameters are 0 but those given.
    Private Shared Function ReadA4(values As Dictionary(Of Integer, Integer)) As A4ParamFile
        Dim def_path As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "def", "A4_to_A5")
        Dim a4_def As New A4DefFile()
        Using sr As New TextFieldParser(def_path & ".def")
            Assert.True(a4_def.ReadFileStream(sr))
        End Using
        Dim a5_def As New A5DefFile()
        Using sr As New TextFieldParser(def_path & ".csv")
            Assert.True(a5_def.ReadFileStream(sr))
        End Using
        ' The converter classes read the definitions from the program's application object, so
        ' both are stored there before the old file is read and converted. The object is typed
        ' Object, so these assignments are late-bound.
        App.m_a4_def_file = a4_def
        App.m_a5_def_file = a5_def

        Dim text As New StringBuilder("#old file" & vbCrLf & "MODEL" & vbCrLf & "DATA,,T1,Test" & vbCrLf & "END" & vbCrLf & "USER DATA" & vbCrLf)
        ' All 128 parameters, 0x00 to 0x7F, are written. TryGetValue leaves v at 0 for any number
        ' not given.
        For no As Integer = 0 To 127
            Dim v As Integer = 0
            values.TryGetValue(no, v)
            ' For example, {49, 6} gives "DATA,0x31,6,Pr31".
            text.AppendFormat("DATA,0x{0:X2},{1},Pr{0:X2}" & vbCrLf, no, v)
        Next
        text.Append("END" & vbCrLf & "DEF END" & vbCrLf)
        Dim a4 As New A4ParamFile()
        Using sr As New TextFieldParser(New StringReader(text.ToString()))
            Assert.True(a4.ReadFileStream(sr))
        End Using
        Return a4
    End Function

    <Fact>
    Public Sub ConvertsGearRescalesAndClampsIntoFin()
        Dim a4 = ReadA4(New Dictionary(Of Integer, Integer) From {
            {49, 6}, {51, 100}, {52, 3000}, {68, 2500}, {69, 10000}, {72, 10000}, {75, 2500}, {122, 1}})
        Dim fin As String = Path.GetTempFileName()
        Try
            Dim a5 As New A5ParamFile()
            a5.m_file_path = fin
            ' Old resolution 10000 pulses, new 1048576: the factor is 1048576/10000, which reduces
            ' to 65536/625.
            a5.SetResolution(10000, 1048576)
            a5.SetData(a4)
            a5.SaveFile()

            ' The saved file is read as UTF-16 (Encoding.Unicode), so the text comparisons below
            ' match.
            Dim lines As String() = File.ReadAllLines(fin, Encoding.Unicode)
            Assert.Contains("MODEL,T1,Test,", lines)
            ' Gear 10000/2500 at 10000 pulses becomes the same ratio at 1048576 (×65536/625).
            Assert.Contains(lines, Function(l) l.StartsWith("0,9,655360000 ,"))
            ' 10000 × 65536 = 655360000 and 2500 × 625 = 1562500. The ratio stays 4 × 104.8576.
            ' The padding before the comma makes StartsWith match the whole value.
            Assert.Contains(lines, Function(l) l.StartsWith("0,10,1562500  ,"))
            ' 100 is rescaled to 10486; 3000 would be 314573 and is clamped to 20000.
            Assert.Contains(lines, Function(l) l.StartsWith("1,17,10486    ,"))
            ' 100 × 104.8576 = 10485.76, which rounds to 10486.
            Assert.Contains(lines, Function(l) l.StartsWith("1,18,20000    ,"))
            ' Definition entries past the converted classes are copied as they stand.
            Assert.Contains(lines, Function(l) l.StartsWith("7,1,0"))
            ' The end marker is the file's last line, after the copied entries.
            Assert.Equal("CSV END,,,", lines(lines.Length - 1))
        Finally
            File.Delete(fin)
        End Try
    End Sub

    <Fact>
    Public Sub ValueOutsideTheDefinitionIsRejected()
        Dim a4 = ReadA4(New Dictionary(Of Integer, Integer) From {{7, 15}, {8, 12}})
        ' 12 is accepted for Pr08. 15 for Pr07 throws, and the message names the parameter. 200
        ' throws because only numbers 0 to 127 were written.
        Assert.Equal(12, a4.GetParamValue(8))
        Dim ex = Assert.Throws(Of ApplicationException)(Function() a4.GetParamValue(7))
        Assert.Contains("Pr07", ex.Message)
        Assert.Throws(Of ApplicationException)(Function() a4.GetParamValue(200))
    End Sub

    ' Both definitions with a blank line between two entries, as an editor leaves one: the entry after it is read too.
    <Fact>
    Public Sub ABlankLineInADefinitionKeepsTheEntriesAfterIt()
        Dim a4 As New A4DefFile()
        ' The blank line sits between the two entries. The test then reads entry 2's limit, max
        ' 20, to show the entry after the gap was read.
        Using sr As New TextFieldParser(New StringReader("PARA MENU" & vbCrLf & "DATA,1,a,0,10,b,c" & vbCrLf & vbCrLf & "DATA,2,a,0,20,b,c" & vbCrLf & "END" & vbCrLf))
            Assert.True(a4.ReadFileStream(sr))
        End Using
        Dim min, max As Integer
        Assert.True(a4.GetParamLimit(2, min, max))
        Assert.Equal(20, max)

        Dim a5 As New A5DefFile()
        Using sr As New TextFieldParser(New StringReader("PARTICULAR APPLICATION" & vbCrLf & "0,1,5,Gain" & vbCrLf & vbCrLf & "0,2,7,Filter" & vbCrLf & "END" & vbCrLf))
            Assert.True(a5.ReadFileStream(sr))
        End Using
        Dim value As Integer, name As String = Nothing
        ' A result of -1 would mean the entry was not found. Here 7 is read from entry 0,2, which
        ' sits past the blank line.
        Assert.NotEqual(-1, a5.GetDefValue(0, 2, value, name))
        Assert.Equal(7, value)
    End Sub

End Class
