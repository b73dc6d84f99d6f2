Namespace Project1
Partial Friend Class FrmMonitor

    ''' <summary>
    ''' Match of one time in m_GetData1HighLow: with FindIndex it gives the first entry of that
    ''' time (scrtimeLambda), with FindLastIndex the last one (scrtimeLambda2).
    ''' </summary>
    Private Class scrtimeLambda
        Private ReadOnly m_Time As DateTime
        Public Sub New(ByVal time As DateTime)
            m_Time = time
        End Sub
        Public Function V(ByVal item As GridHighLow) As Boolean
            Return item.Time = m_Time
        End Function
    End Class

    Private Class scrtimeLambda2
        Inherits scrtimeLambda
        Public Sub New(ByVal time As DateTime)
            MyBase.New(time)
        End Sub
    End Class

End Class
End Namespace
