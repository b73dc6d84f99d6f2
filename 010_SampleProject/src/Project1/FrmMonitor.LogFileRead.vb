Option Strict Off
Option Explicit On
Namespace Project1
Partial Friend Class FrmMonitor

    ''' <summary>
    ''' Reads the monitor log m_ReadInFiles, as FIL_OpenCsv and PutDATA wrote it, for playback: the
    ''' amplifier name into lblHedAmp and the series name into MeiString ([Disp Setting]), the
    ''' columns that the [Status Disp Header] rows name, then each [Log Data] row into
    ''' m_GetData1..3HighLow (time and level of the three pins), m_GetAbsoluteEncoder and
    ''' m_HighLow (the monitor values). False when the file can't be read or holds no data row.
    ''' </summary>
    Private Function CSV_MakeArray(ByRef MeiString As String) As Boolean
        Dim cols As New List(Of Integer)
        Dim section As String = ""
        Dim n As Integer = -1
        Try
            RedimDummy("m_GetData1HighLow", 0)
            RedimDummy("m_GetData2HighLow", 0)
            RedimDummy("m_GetData3HighLow", 0)
            RedimDummy("m_GetAbsoluteEncoder", 0)
            RedimDummy("m_HighLow", 56, 0)
            For Each line As String In System.IO.File.ReadAllLines(m_ReadInFiles, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
                Dim f() As String = line.Split(","c)
                If f(0).StartsWith("[") Then
                    section = f(0)
                    Continue For
                End If
                If f(0).StartsWith("#") OrElse f(0).Trim() = "" Then Continue For
                Select Case section
                    Case "[Disp Setting]"
                        If f(0) = "Amp Name" AndAlso f.Length > 2 Then
                            lblHedAmp.Text = f(1)
                            MeiString = f(2)
                        End If
                    Case "[Status Disp Header]"
                        cols.Add(CInt(f(0)))
                    Case "[Log Data]"
                        If n + 1 > 10000 OrElse f.Length < 6 Then Exit For
                        n += 1
                        Dim t As DateTime = DateTime.ParseExact(f(1), "yyyy/MM/dd HH:mm:ss", GLB15.JPNCulture)
                        m_GetData1HighLow(n).Time = t
                        m_GetData1HighLow(n).Count = CLng(f(2))
                        m_GetData1HighLow(n).HorL = CLng(f(2))
                        m_GetData2HighLow(n).Time = t
                        m_GetData2HighLow(n).Count = CLng(f(3))
                        m_GetData2HighLow(n).HorL = CLng(f(3))
                        m_GetData3HighLow(n).Time = t
                        m_GetData3HighLow(n).Count = CLng(f(4))
                        m_GetData3HighLow(n).HorL = CLng(f(4))
                        m_GetAbsoluteEncoder(n) = CShort(Val(f(5)))
                        For c As Integer = 0 To cols.Count - 1
                            Dim idx As Integer = cols(c)
                            If idx > 55 OrElse 6 + c >= f.Length Then Continue For
                            m_HighLow(idx, n) = GLB_Amplifier(idx)
                            m_HighLow(idx, n).Value = CLng(Val(f(6 + c)))
                        Next
                End Select
            Next
        Catch ex As Exception
            FrmLog.log("CSV_MakeArray:" & ex.Message, 1)
            Return False
        End Try
        If n < 0 Then Return False
        RedimPreserveDummy("m_GetData1HighLow", n)
        RedimPreserveDummy("m_GetData2HighLow", n)
        RedimPreserveDummy("m_GetData3HighLow", n)
        RedimPreserveDummy("m_GetAbsoluteEncoder", n)
        RedimPreserveDummy("m_HighLow", 56, n)
        Return True
    End Function

End Class
End Namespace
