' A modal editor for one row of up to 20 comment lines in the shared GLB_Comment table. Exec picks
' the row with Typ, and DispComment joins its stored lines into the text box. On every edit, the
' text box is cleaned and each line is cut to 200 Shift_JIS bytes. OK writes the lines back,
' trimmed, and sets GLB_OK to True. Cancel leaves the table unchanged and GLB_OK False.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmRem
    Inherits System.Windows.Forms.Form
    Dim PVT_Typ As Short
    ''' <summary>
    ''' This flag is set while TxtCmt_TextChanged rewrites the text box, so that the handler does
    ''' not run again on its own changes.
    ''' </summary>
    Dim StopFlg As Boolean
    ''' <summary>
    ''' A one-element control array; handlers find their box with Array.IndexOf.
    ''' </summary>
    Public TxtCmt(0) As System.Windows.Forms.TextBox
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        TxtCmt(0) = _TxtCmt_0
        Dim i As Integer
        For i = 0 To TxtCmt.Length - 1
            AddHandler TxtCmt(i).Enter, AddressOf TxtCmt_Enter
            AddHandler TxtCmt(i).TextChanged, AddressOf TxtCmt_TextChanged
        Next
        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    Public Overloads Sub Exec(ByRef Typ As Object, ByRef cap As String, Optional ByRef Footer As String = "コメントはグラフデータやパラメータと共に保存されます。")
        ' When the caller keeps the built-in default footer, it is swapped for the resource
        ' string.
        If Footer = "コメントはグラフデータやパラメータと共に保存されます。" Then
            Footer = rm.GetString("FrmRem_FrmRem_Exec_Save").ToString
        End If
        ' GLB_OK is cleared first, so only a successful OK click leaves it True after ShowDialog
        ' returns.
        GLB_OK = False
        PVT_Typ = Typ
        Call DispComment()
        Me.Text = cap
        LblFoot.Text = Footer
        Me.ShowDialog()
    End Sub
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        GLB_OK = False
        Me.Close()
    End Sub
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Dim i, j As Integer
        ' Extra lines past the twentieth are accepted only if they are blank. Otherwise the dialog
        ' stays open with the focus on the text box.
        If TxtCmt(0).Lines.Length > 20 Then
            For j = 20 To TxtCmt(0).Lines.Length - 1
                If Trim(TxtCmt(0).Lines(j)) <> "" Then
                    MsgBox(rm.GetString("FrmRem_FrmRem_Exec_Err").ToString)
                    TxtCmt(0).Focus()
                    Exit Sub
                End If
            Next
        End If

        ' All 20 slots are cleared first, so slots past the last entered line end up empty.
        For i = 0 To 19
            GLB_Comment(PVT_Typ, i) = ""
        Next
        For i = 0 To TxtCmt(0).Lines.Length - 1
            GLB_Comment(PVT_Typ, i) = Trim(TxtCmt(0).Lines(i))
            If i = 19 Then Exit For
        Next
        GLB_OK = True
        Me.Close()
    End Sub
    Sub DispComment()
        Dim i As Integer
        Dim ENIdx As Integer

        TxtCmt(0).Text = ""
        ENIdx = -1
        ' The scan runs from slot 19 downwards to find the last non-blank slot, so trailing empty
        ' slots produce no blank lines. If every slot is blank, ENIdx stays -1 and the text box
        ' stays empty.
        For i = 19 To 0 Step -1
            If Not IsNothing(GLB_Comment(PVT_Typ, i)) Then
                If Trim(GLB_Comment(PVT_Typ, i)) <> "" Then
                    ENIdx = i
                End If
            End If
            If ENIdx <> -1 Then Exit For
        Next

        For i = 0 To ENIdx
            ' The separator is added only once some text exists, so blank slots before the first
            ' non-empty one add no lines.
            If TxtCmt(0).Text <> "" Then
                TxtCmt(0).Text = TxtCmt(0).Text & vbCrLf
            End If
            TxtCmt(0).Text = TxtCmt(0).Text & GLB_Comment(PVT_Typ, i)
        Next

    End Sub
    Private Sub TxtCmt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        TxtCmt(0).SelectionStart = 0
    End Sub
    Private Sub TxtCmt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Every assignment to Text below raises this event again. StopFlg makes those nested calls
        ' return at once.
        Dim Index As Short = System.Array.IndexOf(TxtCmt, eventSender)
        If StopFlg Then Exit Sub
        StopFlg = True

        Dim COMMENT As String
        Dim CaPosi As Integer
        Dim ByteMAX As Integer = 200
        Dim Di As Integer
        Dim LL As Integer
        Dim TBuf() As String
        Dim ByteWork As Integer
        Dim i As Integer

        CaPosi = TxtCmt(Index).SelectionStart

        COMMENT = UTY_CutCommaQuot(TxtCmt(Index).Text)
        If TxtCmt(Index).Text <> COMMENT Then
            Panaterm.UpdStat(rm.GetString("FrmRem_FrmRem_TxtCmt_TextChanged_Memo").ToString)
            TxtCmt(Index).Text = COMMENT
        End If


        ' The lines are copied out before the box is cleared, because the rebuild reads from TBuf.
        LL = TxtCmt(Index).Lines.Length - 1
        ReDim TBuf(LL)
        For i = 0 To LL
            TBuf(i) = TxtCmt(Index).Lines(i)
        Next
        TxtCmt(0).Text = ""
        For i = 0 To LL
            If i = 1 And TxtCmt(Index).Text = "" Then
                TxtCmt(Index).Text = TxtCmt(Index).Text & vbCrLf
            ElseIf TxtCmt(Index).Text <> "" Then
                TxtCmt(Index).Text = TxtCmt(Index).Text & vbCrLf
            End If
            ' The loop counts the characters Di to drop from the end until the excess is covered.
            ' For example, 202 single-byte characters give an excess of 2, so Di = 2 and the
            ' result is 200 bytes. A 201-byte line ending in a two-byte character drops only that
            ' character, leaving 199 bytes.
            If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(TBuf(i)) > ByteMAX Then
                ByteWork = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(TBuf(i)) - ByteMAX
                Di = 0
                Dim WorkStr As String = TBuf(i)
                Do
                    Di = Di + 1
                    Dim LastChr As String = Strings.Right(WorkStr, 1)
                    If ByteWork <= System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(LastChr) Then Exit Do
                    ByteWork = ByteWork - System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(LastChr)
                    WorkStr = Strings.Left(WorkStr, Len(WorkStr) - 1)
                Loop
                TxtCmt(Index).Text = TxtCmt(Index).Text & Strings.Left(TBuf(i), Len(TBuf(i)) - Di)
            Else
                TxtCmt(Index).Text = TxtCmt(Index).Text & TBuf(i)
            End If
        Next i
        ' Mid is 1-based, so this tests the character just before the caret. If that character is
        ' a CR, the caret moves back so it is not placed between CR and LF.
        If CaPosi <> 0 Then
            If Mid(TxtCmt(Index).Text, CaPosi, 1) = vbCr Then CaPosi = CaPosi - 1
        End If
        TxtCmt(Index).SelectionStart = CaPosi

        TxtCmt(Index).ScrollToCaret()
        StopFlg = False

    End Sub

    Private Sub FrmRem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = rm.GetObject("IcoWELVAREX")

        ' Auto-scrolling is turned on only when GLB15.AutoScrolEnable approves this form.
        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If

        StopFlg = False
    End Sub
End Class
End Namespace
