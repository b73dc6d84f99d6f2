Namespace Project1
Public Class AlreadySet
	Public Const CTRL_MODE_MAX As Integer = 2
	Public Const IO_POS As Integer = 0
	Public Const IO_VEL As Integer = 1
	Public Const IO_TRQ As Integer = 2
    ''' <summary>
    ''' Each list holds the strings for one mode, and every member picks its list by matching
    ''' ctrl_mode against IO_POS, IO_VEL and IO_TRQ.
    ''' </summary>
    Private Pos As List(Of String)
    Private Vel As List(Of String)
    Private Trq As List(Of String)
	''' <summary>
	''' An index past the end is clamped to the last entry. A negative index, or an empty list
	''' (where clamping gives -1), throws and is caught, and an empty string is returned. An unknown
	''' mode also returns an empty string.
	''' </summary>
	Default Public ReadOnly Property Item(ctrl_mode As Integer, index As Integer) As String
		Get
			Dim Result As String

			Try
				Select Case (ctrl_mode)
					Case IO_POS
						' With three entries, index 7 becomes 2, so the last entry is returned.
						If (index >= Pos.Count) Then index = Pos.Count - 1
						Result = Pos(index)
					Case IO_VEL
						If (index >= Vel.Count) Then index = Vel.Count - 1
						Result = Vel(index)
					Case IO_TRQ
						If (index >= Trq.Count) Then index = Trq.Count - 1
						Result = Trq(index)
					Case Else
						Result = ""
				End Select
			Catch ex As Exception
				Result = ""
			End Try
			Return Result
		End Get
	End Property

	Public Sub New()
		Pos = New List(Of String)
		Vel = New List(Of String)
		Trq = New List(Of String)
	End Sub

	''' <summary>
	''' An unknown mode adds nothing and raises no error.
	''' </summary>
	Public Sub Add(ctrl_mode As Integer, sign As String)
		Select Case (ctrl_mode)
			Case IO_POS
				Me.Pos.Add(sign)
			Case IO_VEL
				Me.Vel.Add(sign)
			Case IO_TRQ
				Me.Trq.Add(sign)
		End Select
	End Sub

	Public Sub Clear(ctrl_mode As Integer)
		Select Case (ctrl_mode)
			Case IO_POS
				Pos.Clear()
			Case IO_VEL
				Vel.Clear()
			Case IO_TRQ
				Trq.Clear()
			' Any mode other than the three clears every list.
			Case Else
				Pos.Clear()
                Vel.Clear()
                Trq.Clear()
		End Select
	End Sub

	Public Function FindIndex(ctrl_mode As Integer, sign As String) As Integer
		Dim Result As Integer

		Select Case (ctrl_mode)
			Case IO_POS
				Result = FindIndexPos(sign)
			Case IO_VEL
				Result = FindIndexVel(sign)
			Case IO_TRQ
				Result = FindIndexTrq(sign)
			' Searches Pos, then Vel, then Trq, and returns the first hit; the index alone does
			' not tell which list matched.
			Case Else
				Result = FindIndexPos(sign)
				If Result < 0 Then Result = FindIndexVel(sign)
				If Result < 0 Then Result = FindIndexTrq(sign)
		End Select
		Return Result
	End Function

    ''' <summary>
    ''' A linear scan that returns the first match, so duplicates give the lowest index; -1 means
    ''' the string was not found.
    ''' </summary>
    Private Function FindIndexPos(sign As String) As Integer
        Dim i As Integer
        Dim Result As Integer = -1

        For i = 0 To Pos.Count - 1
            If Pos(i) = sign Then
                Result = i
                Exit For
            End If
        Next i
        Return Result
    End Function

    Private Function FindIndexVel(sign As String) As Integer
        Dim i As Integer
        Dim Result As Integer = -1

        For i = 0 To Vel.Count - 1
            If Vel(i) = sign Then
                Result = i
                Exit For
            End If
        Next i
        Return Result
    End Function

    Private Function FindIndexTrq(sign As String) As Integer
        Dim i As Integer
        Dim Result As Integer = -1

        For i = 0 To Trq.Count - 1
            If Trq(i) = sign Then
                Result = i
                Exit For
            End If
        Next i
        Return Result
    End Function
End Class
End Namespace
