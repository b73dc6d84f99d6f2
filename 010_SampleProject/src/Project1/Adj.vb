' Reads control adjustment records from a UTF-16 text file into an s_adj, then uses them to
' correct a control's text. Call Initialize and then ADJ_Open before ADJ_Ctrl, which only searches
' the first Cnt entries.
Imports Project1
Imports System.Text
Namespace Project1
Module Adj

    ' ADJファイル内容
    Structure s_ctl
        Public Name As String    ' コントロール名称
        Public Default_Renamed As Integer ' 標準値
        Public Lower As Integer    ' 許容下限
        Public Upper As Integer    ' 許容上限
        Public Fmt As String    ' 書式
    End Structure

    Structure s_adj
        <VBFixedArray(50)>
        Dim Ctl() As s_ctl
        Public Cnt As Short ' ADJファイル内の項目数

        Public Sub Initialize()
            ' This creates indices 0 to 50, so the array holds 51 entries.
            ReDim Ctl(50)
        End Sub
    End Structure

    'ADJファイル読込み
    Function ADJ_Open(ByRef adj As s_adj, ByRef fname As String) As Object
        Dim fp As StreamReaderEx
        Dim w As Short
        Dim tmp As String = Nothing
        ' The function returns False on every early exit and True only after the whole file is
        ' read.
        ADJ_Open = False
        Err.Clear()
        On Error Resume Next
        ' ファイルオープン
        fp = New StreamReaderEx(uty.UTY_AppFullPath(fname), System.Text.Encoding.GetEncoding("UTF-16"))
        If uty.UTY_ErrBox(rm.GetString("adj_adj_ADJOpen_UpperLower").ToString & fname) Then Exit Function
        adj.Cnt = 0
        w = 0
        Do
            ' Each record is five fields in this order: name, lower, default, upper, format; a
            ' name of "END" stops the loop.
            fp.input(tmp)
            If tmp = "END" Then Exit Do
            adj.Ctl(w).Name = tmp
            fp.input(tmp)
            adj.Ctl(w).Lower = CType(Val(tmp), System.Int32)
            fp.input(tmp)
            adj.Ctl(w).Default_Renamed = CType(Val(tmp), System.Int32)
            fp.input(tmp)
            adj.Ctl(w).Upper = CType(Val(tmp), System.Int32)
            fp.input(tmp)
            adj.Ctl(w).Fmt = tmp
            If uty.UTY_ErrBox(rm.GetString("adj_adj_ADJOpen_UpperLower").ToString & fname) Then fp.Close() : fp.Dispose() : Exit Function
            ' After index 50 is filled, w becomes 51 and the loop stops, so Cnt is at most 51.
            w = CType(w + 1, Short) : If w > 50 Then Exit Do
        Loop
        adj.Cnt = w
        fp.Close() : fp.Dispose()

        ADJ_Open = True
    End Function

    ' コントロール表示
    Sub ADJ_Ctrl(ByRef adj As s_adj, ByRef Ctrl As Control)
        Dim j As Short
        Err.Clear()
        On Error Resume Next
        For j = 0 To adj.Cnt - 1
            If adj.Ctl(j).Name = Ctrl.Name Then
                ' Text that is not numeric becomes the default value in the entry's format.
                If Not IsNumeric(Ctrl.Text) Then Ctrl.Text = adj.Ctl(j).Default_Renamed.ToString(adj.Ctl(j).Fmt)
                ' The comparison includes equality, so for a range of 0 to 100, "150" becomes
                ' "100".
                If Val(Ctrl.Text) <= adj.Ctl(j).Lower Then Ctrl.Text = adj.Ctl(j).Lower.ToString(adj.Ctl(j).Fmt)
                If Val(Ctrl.Text) >= adj.Ctl(j).Upper Then Ctrl.Text = adj.Ctl(j).Upper.ToString(adj.Ctl(j).Fmt)
                Exit Sub
            End If
        Next j
        ' This is reached only when no entry's name matches the control's name.
        MsgBox(rm.GetString("adj_adj_ADJ_Ctrl_NoCtrl"))
    End Sub
End Module
End Namespace
