' A grid subclass makes Enter raise a cell click on columns 1 and 2 instead of moving to the next
' row. A helper class keeps a scaled integer frequency in one assortment/number slot of the shared
' GLB_user_data table. Callers set the averaging weight with Initialize, seed the slot with
' InitSet or WeightAverage, fold in new readings with WeightAverage, and compare readings against
' the slot with NearCheck and NearValue.
Namespace Project1
Public Class DataGridViewEx6
    Inherits DataGridView
    Private EditBuf As String                                   ''編集前のデータ
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Returning False here lets Enter go on to ProcessDataGridViewKey instead of being
        ' consumed as a command or dialog key.
        If (keyData And Keys.KeyCode) = Keys.Enter Then     ''EnterをInvalidにする
            Return False
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If (keyData And Keys.KeyCode) = Keys.Enter Then     ''EnterをInvalidにする
            Return False
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        If e.KeyCode = Keys.Enter Then
            If RowCount <> 0 Then
                ' This acts only when rows exist and the current column is 1 or 2; returning False
                ' for every Enter keeps the grid from moving the current cell down.
                If 1 <= CurrentCell.ColumnIndex AndAlso CurrentCell.ColumnIndex <= 2 Then
                    OnCellClick(New DataGridViewCellEventArgs(CurrentCell.ColumnIndex, CurrentCell.RowIndex))
                End If
            End If
            Return False
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function
End Class

Class CalcDampingFreq
    Const nAlpha As Double = 1.2589254117941673
    Private Fassortment As Integer
    Private Fno As Integer
    Private Fdecimal As Integer
    Private Ftemp As Integer
    Private Fweight As Integer

    Public Sub New(ByVal assortment As Integer, ByVal no As Integer, ByVal scale As Integer)
        Fassortment = assortment
        Fno = no
        Fdecimal = scale
        Ftemp = 0
        Fweight = 0
    End Sub
    ''' <summary>
    ''' Fweight becomes 2 raised to count, so a count of 3 gives 8. A count of 0 or less keeps the
    ''' old weight, which is 0 on a new object; then Ftemp stays 0 and every WeightAverage re-seeds.
    ''' Fvalue = 0 also zeroes the shared slot.
    ''' </summary>
    Public Sub Initialize(ByVal count As Integer)
        If 0 < count Then
            Fweight = Math.Pow(2, count)
        End If
        Ftemp = 0
        Fvalue = 0
    End Sub

    Public ReadOnly Property DFreq As Double
        Get
            Return GLB_user_data(Fassortment, Fno) / Math.Pow(10, Fdecimal)
        End Get
    End Property
    Private Property Fvalue As Integer
        Get
            Return GLB_user_data(Fassortment, Fno)
        End Get
        Set(value As Integer)
            GLB_user_data(Fassortment, Fno) = value
        End Set
    End Property
    Public Function NearCheck(ByVal VFreq As Double) As Boolean
        Dim rtn As Boolean = False
        Dim iValue As Integer = Int(VFreq * Math.Pow(10, Fdecimal))
        If Fvalue <> 0 Then
            ' A reading matches if it lies between Fvalue/nAlpha rounded up and Fvalue*nAlpha
            ' truncated, so Fvalue 1000 accepts 795 to 1258. An empty slot (0) never matches.
            Dim low As Integer = Math.Ceiling(Fvalue / nAlpha)
            Dim high As Integer = CInt(Fix(Fvalue * nAlpha))
            If low <= iValue AndAlso iValue <= high Then
                rtn = True
            End If
        End If
        Return rtn
    End Function
    Public Function NearValue(ByVal comp_val As Double) As Integer
        Dim FreqVal As Integer = CInt(Fix(comp_val * Math.Pow(10, Fdecimal)))
        Return Math.Abs(Fvalue - FreqVal)
    End Function
    Public Function InitCheck() As Boolean
        Dim rtn As Boolean = False
        If Fvalue <> 0 Then
            rtn = True
        End If
        Return rtn
    End Function
    Public Sub InitSet(ByVal VFreq As Double)
        Dim iValue As Integer = CInt(Fix(VFreq * Math.Pow(10, Fdecimal)))
        Ftemp = iValue * Fweight
        Fvalue = iValue
    End Sub
    Public Sub WeightAverage(ByVal VFreq As Double)
        ' Int floors negative readings, while InitSet and NearValue use Fix, which truncates
        ' toward zero.
        Dim iValue As Integer = Int(VFreq * Math.Pow(10, Fdecimal))
        If Ftemp <= 0 Then
            InitSet(VFreq)
            Exit Sub
        End If
        ' The running sum holds Fweight copies of the average. With weight 8 and Fvalue 100 the
        ' sum is 800; a reading of 120 makes it 820, and Fvalue becomes 102.
        Ftemp = Ftemp - Fvalue + iValue
        Fvalue = CInt(Fix(Ftemp / Fweight))
    End Sub
    Public Function DFreqPara() As Para
        Return New Para() With {.assortment = Fassortment, .no = Fno}
    End Function
End Class
End Namespace
