' Loads and saves one set of graph traces plus fifteen display and tuning parameters. There are
' two text formats, chosen by GLB_Protocol: when it is 1, a "#"-headed file whose samples are
' packed eight per Ihx.INTEL record; otherwise a comma-separated table. Readers fill the WGD.WGDAT
' graph arrays and the module-level gh_scale, then call parameter_set to push those parameters
' into MC, WGD and GLB_user_data. Before writing, set_scale is meant to copy current state back
' into gh_scale, and the writers emit it. Between steps, a nonzero UTY_ErrBox result for the
' progress message aborts the operation with a 0 result.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Text
Namespace Project1
Module gh_open
  ''' <summary>
  ''' Positions in gh_scale, in the order the parameter lines are written. Both readers assign
  ''' values by position and ignore the letter on each "p" line, so reordering these breaks files
  ''' already saved.
  ''' </summary>
  Const R_S_SCALE As Short = 0
  Const Q_T_SCALE As Short = 1
  Const D_E_SCALE As Short = 2
  Const h_m_disp As Short = 3
  Const r_S_range As Short = 4
  Const q_T_range As Short = 5
  Const d_E_range As Short = 6
  Const x_Time_range As Short = 7
  Const H_m_item As Short = 8
  Const X_m_scale As Short = 9
  Const P_KP As Short = 10
  Const V_KVP As Short = 11
  Const I_KVI As Short = 12
  Const F_FF As Short = 13
  Const W_color As Short = 14

  ''' <summary>
  ''' Declared with upper bound 15, so it has 16 slots, but only indices 0 to 14 are read, written
  ''' or saved.
  ''' </summary>
  Public gh_scale(15) As Short
  Public day_data As String
  Public comment_data As String

  ''' <summary>
  ''' Staging area for decoded records; at most 125 records of 8 values fill indices 0 to 999. It is
  ''' never cleared, so slots beyond a short file keep values from an earlier read.
  ''' </summary>
  Dim graph_temp_data(1000) As Short

  ''' <summary>
  ''' Returns the chosen reader's result (-1 on success), or 0 when the file's format does not match
  ''' GLB_Protocol or the progress check aborts.
  ''' </summary>
  Public Function gh_fileopen(ByRef f_name As Object, ByRef MC As WGD.MesCond) As Short

    FileClose(1)

    Err.Clear()

    ' From here on, runtime errors are ignored and execution continues, so a missing file surfaces
    ' later as bad or empty data, not as an exception.
    On Error Resume Next

    Dim io_ptr = New StreamReaderEx(CStr(f_name), System.Text.Encoding.GetEncoding("UTF-16"))
    Dim mes_tmp As String = GLB15.rm.GetString("ReadingGraphData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : Return 0 'デ-タ読み込み中のエラー処理
    ' Only the first character is peeked at; a leading "#" marks the record format, and anything
    ' else is treated as the comma-separated format.
    Dim pchar As Object = io_ptr.InputString(1, 1)
    io_ptr.Close()
    Dim gh_fileread As Short
    If pchar = "#"c Then ' Different MES format
      If GLB_Protocol = 1 Then ' msd3ax mode
        gh_fileread = x_gh_read(f_name, MC)
        GoTo x_read_end
      Else
        MsgBox(GLB15.rm.GetString("graph_graph_gh_fileopen_Different").ToString(), MsgBoxStyle.OkOnly, Nothing)
        gh_fileopen = 0
        Exit Function
      End If
    End If

    ' A non-"#" file is accepted only outside protocol 1; the "#" case above already jumped past
    ' this block.
    If GLB_Protocol <> 1 Then ' Caution Different MES format
      gh_fileread = ex_gh_read(f_name, MC)
    Else
      MsgBox(GLB15.rm.GetString("graph_graph_gh_fileopen_Different").ToString(), MsgBoxStyle.OkOnly, Nothing)
      gh_fileopen = 0
      Exit Function
    End If

x_read_end:
    gh_fileopen = gh_fileread

    'デ-タ読み込み終了
    mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
    ' The result of this final progress call is discarded and does not affect the return value.
    Void = UTY_ErrBox(mes_tmp)
  End Function


  ''' <summary>
  ''' Parses the layout x_ghwrite produces, consuming header lines in strict order: time block,
  ''' optional comment block, parameter block, then data records. Returns -1 on success and 0 on
  ''' abort or on a record error.
  ''' </summary>
  Public Function x_gh_read(ByRef f_name As Object, ByRef MC As WGD.MesCond) As Short

    Dim temp_ptr, pchar, i, j As Object
    Dim scale_i As Object
    Dim it_time As Short
    Dim f_read As Object
    Dim head_char As String


    temp_ptr = Nothing
    x_gh_read = 0

    Dim msd_in As New Ihx.INTEL()

    Dim io_ptr = New StreamReaderEx(CStr(f_name), System.Text.Encoding.GetEncoding("UTF-16"))
    Dim mes_tmp As String
    mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : GoTo x_read_end
    ' Discards the "# time data" line. The next 15 characters become day_data, and the following
    ' two reads consume the rest of that line and "# end of time data".
    io_ptr.input(1, temp_ptr)
    day_data = io_ptr.InputString(1, 15)
    io_ptr.input(1, temp_ptr)
    io_ptr.input(1, temp_ptr)
    mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : GoTo x_read_end

    ' Skips "# " and keeps the next letter. "c" from "# comment start" means a comment block is
    ' present; otherwise the letter belongs to "# graph parameter".
    io_ptr.InputString(1, 2)
    head_char = io_ptr.InputString(1, 1)
    io_ptr.input(1, temp_ptr)

    ' Reads the comment text line, then discards "# end of comment" and "# graph parameter",
    ' keeping the stream aligned with the no-comment path.
    If head_char = "c" Then
      io_ptr.input(1, temp_ptr)
      comment_data = GLB15.rm.GetString("graph_graph_x_gh_read_Comment").ToString() & (temp_ptr)
      io_ptr.input(1, temp_ptr)
      io_ptr.input(1, temp_ptr)
    End If

    mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : GoTo x_read_end

    ' Each parameter line looks like "p R 5": two 2-character reads skip "p " and the letter, then
    ' the number goes into gh_scale(i).
    For i = 0 To 14 Step 1
      temp_ptr = io_ptr.InputString(1, 2)
      temp_ptr = io_ptr.InputString(1, 2)
      io_ptr.input(1, gh_scale(i))
    Next

    io_ptr.input(1, temp_ptr)

    mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : GoTo x_read_end


    ' Runs before the records are read, so the range indices, time_range and GLB_user_data already
    ' reflect the file if decoding stops partway.
    parameter_set(MC)

    'ŽžŠÔŽ²‚Ì•ÏŠ·
    Select Case gh_scale(x_Time_range)
      Case 0
        ' Record count minus one: 0 gives 32 records (256 values), 1 gives 63, and any other value
        ' gives 125 (1000 values, the full 500 samples per trace).
        it_time = 31
      Case 1
        it_time = 62
      Case Else
        it_time = 124
    End Select


    io_ptr.input(1, temp_ptr)

    scale_i = 0

    For i = 0 To it_time Step 1

      ' True means one data record was decoded into msd_in.recode_data. False with error_Renamed 1
      ' or 2 aborts with a message; any other false result, such as an end record, leaves the loop
      ' early and the data read so far is still used.
      pchar = Ihx.IHX_ReadOneLine(io_ptr, msd_in, GLB_PromptBuf)

      If pchar = True Then

        For j = 0 To 7 Step 1
          graph_temp_data(j + scale_i) = CShort(msd_in.recode_data(j))
        Next

        scale_i = scale_i + 8

      Else
        If msd_in.error_Renamed = 1 Then
          MsgBox(GLB15.rm.GetString("graph_graph_x_gh_read_Fail").ToString())
          x_gh_read = 0
        ElseIf msd_in.error_Renamed = 2 Then
          MsgBox(GLB15.rm.GetString("graph_graph_x_gh_read_Error").ToString())
          x_gh_read = 0
        Else
          Exit For
        End If

        io_ptr.Close()
        GoTo x_read_end

      End If

      mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
      If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : GoTo x_read_end

    Next

    io_ptr.Close()
    io_ptr.Dispose()

    ' Records hold samples interleaved: even slots are the TAUTUNE trace and odd slots are the
    ' second trace. Sample 10, for example, comes from slot 20 and its partner from slot 21.
    For f_read = 0 To 499 Step 1
      WGD.WGDAT(WGD.TAUTUNE).Graph(f_read) = graph_temp_data(f_read * 2)
    Next

    MC.MesReq(0) = True
    MC.MesReq(WGD.SPEED) = False
    MC.MesReq(WGD.CURRENT) = False
    MC.MesReq(WGD.D_ERROR) = False

    ' Only one second trace is stored in this format; H_m_item picks which graph receives the odd
    ' slots and which MesReq flag is set. Other values leave only the TAUTUNE trace requested.
    Select Case (gh_scale(H_m_item))
      Case 0

        For f_read = 0 To 499 Step 1
          WGD.WGDAT(WGD.SPEED).Graph(f_read) = graph_temp_data(f_read * 2 + 1)
        Next

        MC.MesReq(WGD.SPEED) = True

      Case 1

        For f_read = 0 To 499 Step 1
          WGD.WGDAT(WGD.CURRENT).Graph(f_read) = graph_temp_data(f_read * 2 + 1)
        Next

        MC.MesReq(WGD.CURRENT) = True

      Case 2

        For f_read = 0 To 499 Step 1
          WGD.WGDAT(WGD.D_ERROR).Graph(f_read) = graph_temp_data(f_read * 2 + 1)
        Next

        MC.MesReq(WGD.D_ERROR) = True

      Case Else

    End Select

    ' This replaces the sample_time that parameter_set derived from the time range index earlier.
    MC.sample_time = gh_scale(X_m_scale)

    mes_tmp = GLB15.rm.GetString("ReadingGraphData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then GoTo x_read_end

    x_gh_read = -1

x_read_end:

  End Function


  ''' <summary>
  ''' Reads the comma-separated layout of ex_ghwrite: a header whose four tokens say which traces
  ''' exist, 500 rows of four values, and an optional parameter block. Always returns -1.
  ''' </summary>
  Public Function ex_gh_read(ByRef f_name As Object, ByRef MC As WGD.MesCond) As Short

    Dim ft, it_graph As Object

    Dim io_ptr = New StreamReaderEx(CStr(f_name), System.Text.Encoding.GetEncoding("UTF-16"))
    Dim temp_buf As String = Nothing

    MC.MesReq(0) = False
    MC.MesReq(WGD.SPEED) = False
    MC.MesReq(WGD.CURRENT) = False
    MC.MesReq(WGD.D_ERROR) = False

    ' Each call consumes one header token; "0" marks an absent trace. mes_item ends up naming the
    ' last trace present, in the order SPEED, CURRENT, D_ERROR.
    If StrComp(ex_load(io_ptr), "0") <> 0 Then MC.MesReq(0) = True
    If StrComp(ex_load(io_ptr), "0") <> 0 Then MC.MesReq(WGD.SPEED) = True : MC.mes_item = 0
    If StrComp(ex_load(io_ptr), "0") <> 0 Then MC.MesReq(WGD.CURRENT) = True : MC.mes_item = 1
    If StrComp(ex_load(io_ptr), "0") <> 0 Then MC.MesReq(WGD.D_ERROR) = True : MC.mes_item = 2
    io_ptr.ReadLine() ' the rest of the header line

    ' All four graphs are filled from every row whatever the header flags said; absent traces
    ' simply hold the zeros that were written.
    For ft = 0 To 499 Step 1
      io_ptr.input(1, WGD.WGDAT(WGD.TAUTUNE).Graph(ft))
      io_ptr.input(1, WGD.WGDAT(WGD.SPEED).Graph(ft))
      io_ptr.input(1, WGD.WGDAT(WGD.CURRENT).Graph(ft))
      io_ptr.input(1, WGD.WGDAT(WGD.D_ERROR).Graph(ft))

    Next

    ' Sets defaults first, so a file without a parameter block still yields a complete gh_scale.
    typ_scale(MC)

    ' The token after the data rows is "# graph parameter" when a block follows; its lines are
    ' then parsed as in x_gh_read.
    If io_ptr.getEof() = False Then

      io_ptr.input(1, temp_buf)

      If Mid(temp_buf, 1, 1) = "#" Then

        For it_graph = 0 To 14 Step 1
          temp_buf = io_ptr.InputString(1, 2)
          temp_buf = io_ptr.InputString(1, 2)
          io_ptr.input(1, gh_scale(it_graph))
        Next

      End If

    End If

    parameter_set(MC)

    io_ptr.Close()

    ex_gh_read = -1

  End Function


  ''' <summary>
  ''' Returns the next token of up to 31 characters. Quote, comma, CR and LF end a started token and
  ''' are skipped before one starts. Characters at or below space are dropped, so "Actual Speed"
  ''' yields ActualSpeed. If no separator closes a started token within 31 characters, it returns an
  ''' empty string.
  ''' </summary>
  Public Function ex_load(ByVal in_ptr As StreamReaderEx) As String

    Dim kankma_bl, in_char As Object
    Dim get_ptr As String
    Dim it_next As Short

    kankma_bl = False
    get_ptr = ""

    For it_next = 0 To 30
      in_char = in_ptr.InputString(1, 1)
      If (in_char = """"c) Or (in_char = ","c) Or (in_char = ControlChars.Lf) Or (in_char = ControlChars.Cr) Then
        If kankma_bl = True Then
          ex_load = get_ptr
          Exit Function
        Else
          GoTo next_char
        End If
      End If
      ' Comparison is on the string value; any character above space, digits and letters included,
      ' counts as token content.
      If in_char > " "c Then
        kankma_bl = True : get_ptr = get_ptr & in_char
      End If
next_char:
    Next

    ex_load = ""

  End Function


  ''' <summary>
  ''' Picks the writer by GLB_Protocol, the same switch gh_fileopen uses to pick a reader.
  ''' </summary>
  Public Function gh_filewrite(ByRef f_name As Object, _
            ByRef MC As WGD.MesCond) As Short

    If GLB_Protocol = 1 Then
      gh_filewrite = x_ghwrite(f_name, MC)
    Else
      gh_filewrite = ex_ghwrite(f_name, MC)
    End If

    ' True is -1 as a Short. The chosen writer's result is passed on.
    If gh_filewrite <> 0 Then gh_filewrite = True

  End Function


  ''' <summary>
  ''' Writes the record format read by x_gh_read. The comment block is always written with a blank
  ''' line, and the number of records follows gh_scale(x_Time_range) exactly as on reading.
  ''' </summary>
  Public Function x_ghwrite(ByRef f_name As Object, _
            ByRef MC As WGD.MesCond) As Short

    Dim it_scale, it_time As Object
    Dim it_data As Short
    Dim it_max As Short

    Dim msd_out As New Ihx.INTEL()

    msd_out.Initialize()

    x_ghwrite = 0

    On Error Resume Next

    Dim io_ptr = New StreamWriterEx(CStr(f_name), False, System.Text.Encoding.GetEncoding("UTF-16"))

    Dim mes_tmp As String
    mes_tmp = GLB15.rm.GetString("WritingGraphicData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : Exit Function

    io_ptr.PrintLine("# time data")
    io_ptr.PrintLine(day_data)
    io_ptr.PrintLine("# end of time data")
    io_ptr.PrintLine("# comment start")
    io_ptr.PrintLine("   ")
    io_ptr.PrintLine("# end of comment")

    io_ptr.PrintLine("# graph parameter")
    io_ptr.PrintLine("p R " & CStr(gh_scale(R_S_SCALE)))
    io_ptr.PrintLine("p Q " & CStr(gh_scale(Q_T_SCALE)))
    io_ptr.PrintLine("p D " & CStr(gh_scale(D_E_SCALE)))
    io_ptr.PrintLine("p h " & CStr(gh_scale(h_m_disp)))
    io_ptr.PrintLine("p r " & CStr(gh_scale(r_S_range)))
    io_ptr.PrintLine("p q " & CStr(gh_scale(q_T_range)))
    io_ptr.PrintLine("p d " & CStr(gh_scale(d_E_range)))
    io_ptr.PrintLine("p x " & CStr(gh_scale(x_Time_range)))
    io_ptr.PrintLine("p H " & CStr(gh_scale(H_m_item)))
    io_ptr.PrintLine("p X " & CStr(gh_scale(X_m_scale)))
    io_ptr.PrintLine("p P " & CStr(gh_scale(P_KP)))
    io_ptr.PrintLine("p V " & CStr(gh_scale(V_KVP)))
    io_ptr.PrintLine("p I " & CStr(gh_scale(I_KVI)))
    io_ptr.PrintLine("p F " & CStr(gh_scale(F_FF)))
    io_ptr.PrintLine("p W " & CStr(gh_scale(W_color)))
    io_ptr.PrintLine("# end of graph parameter")

    io_ptr.PrintLine("# graph data")

    Select Case (gh_scale(x_Time_range))
      Case 0
        it_max = 31
      Case 1
        it_max = 62
      Case Else
        it_max = 124
    End Select

    mes_tmp = GLB15.rm.GetString("WritingGraphicData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : Exit Function

    it_data = 0
    For it_scale = 0 To it_max Step 1

      ' Four samples per record: TAUTUNE goes to even slots, and the selected trace to the odd
      ' slots.
      For it_time = 0 To 3 Step 1
        msd_out.recode_data(it_time * 2) = WGD.WGDAT(WGD.TAUTUNE).Graph(it_data + it_time)
      Next

      ' If more than one trace is requested, later blocks overwrite earlier ones, so CURRENT wins
      ' over D_ERROR, which wins over SPEED. If none is requested, the odd slots keep earlier
      ' values.
      If MC.MesReq(WGD.SPEED) Then
        For it_time = 0 To 3 Step 1
          msd_out.recode_data(it_time * 2 + 1) = WGD.WGDAT(WGD.SPEED).Graph(it_data + it_time)
        Next
      End If

      If MC.MesReq(WGD.D_ERROR) Then
        For it_time = 0 To 3 Step 1
          msd_out.recode_data(it_time * 2 + 1) = WGD.WGDAT(WGD.D_ERROR).Graph(it_data + it_time)
        Next
      End If

      If MC.MesReq(WGD.CURRENT) Then
        For it_time = 0 To 3 Step 1
          msd_out.recode_data(it_time * 2 + 1) = WGD.WGDAT(WGD.CURRENT).Graph(it_data + it_time)
        Next
      End If

      ' The address is the sample index times 4, split into bytes. For it_data 80, 320 gives
      ' addressH 1 and addressL 64.
      msd_out.addressH = CShort((it_data * 4) \ 256) 'Write Adress H
      msd_out.addressL = CShort((it_data * 4) Mod 256)
      msd_out.recode_no = 8
      msd_out.recode_TYPE = 0
      it_data = it_data + 4


      Ihx.IHX_WriteOneLine(io_ptr, msd_out)

      mes_tmp = GLB15.rm.GetString("WritingGraphicData").ToString()
      If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : Exit Function

    Next

    ' A final record with recode_TYPE 1 follows the data records, reusing the last record's other
    ' fields.
    msd_out.recode_TYPE = 1
    Ihx.IHX_WriteOneLine(io_ptr, msd_out)


    io_ptr.Close()
    io_ptr.Dispose()

    mes_tmp = GLB15.rm.GetString("WritingGraphicData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then Exit Function

    x_ghwrite = True

  End Function


  ''' <summary>
  ''' Writes the comma-separated layout: header flags, exactly 500 rows of four values, then the
  ''' parameter lines. This matches ex_gh_read, which reads one token after the rows and then the
  ''' fifteen "p" lines.
  ''' </summary>
  Public Function ex_ghwrite(ByRef f_name As Object, _
              ByRef MC As WGD.MesCond) As Short

    On Error Resume Next

    Dim za As String

    Dim io_ptr = New StreamWriterEx(CStr(f_name), False, System.Text.Encoding.GetEncoding("UTF-16"))
    Dim it_for As Short

    ex_ghwrite = 0

    Dim mes_tmp As String = GLB15.rm.GetString("WritingGraphicData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : Exit Function

    ' Header text for present traces must not be "0", since ex_gh_read treats a literal 0 token as
    ' an absent trace.
    za = ControlChars.Quote & "Actual Speed" & ControlChars.Quote & ","
    If MC.MesReq(WGD.SPEED) Then
      za = za & ControlChars.Quote & "Instruction Speed" & ControlChars.Quote & ","
    Else
      za = za & "0,"
    End If

    If MC.MesReq(WGD.CURRENT) Then
      za = za & ControlChars.Quote & "Output Torque" & ControlChars.Quote & ","
    Else
      za = za & "0,"
    End If

    If MC.MesReq(WGD.D_ERROR) Then
      za = za & ControlChars.Quote & "Error Counter" & ControlChars.Quote
    Else
      za = za & "0"
    End If

    io_ptr.PrintLine(2, za)

    it_for = 0
    ' Str leaves a leading space for non-negative numbers, which LTrim removes; each row is
    ' "a,b,c,d".
    Do
      za = LTrim(Str(WGD.WGDAT(WGD.TAUTUNE).Graph(it_for))) & ","
      za = za & LTrim(Str(WGD.WGDAT(WGD.SPEED).Graph(it_for))) & ","
      za = za & LTrim(Str(WGD.WGDAT(WGD.CURRENT).Graph(it_for))) & ","
      za = za & LTrim(Str(WGD.WGDAT(WGD.D_ERROR).Graph(it_for)))
      io_ptr.PrintLine(2, za)

      mes_tmp = GLB15.rm.GetString("WritingGraphicData").ToString()
      If UTY_ErrBox(mes_tmp) <> 0 Then io_ptr.Close() : Exit Function

      it_for = it_for + 1
    Loop Until it_for > 499

    io_ptr.PrintLine(2, "# graph parameter")
    io_ptr.PrintLine(2, "p R " & CStr(gh_scale(R_S_SCALE)))
    io_ptr.PrintLine(2, "p Q " & CStr(gh_scale(Q_T_SCALE)))
    io_ptr.PrintLine(2, "p D " & CStr(gh_scale(D_E_SCALE)))
    io_ptr.PrintLine(2, "p h " & CStr(gh_scale(h_m_disp)))
    io_ptr.PrintLine(2, "p r " & CStr(gh_scale(r_S_range)))
    io_ptr.PrintLine(2, "p q " & CStr(gh_scale(q_T_range)))
    io_ptr.PrintLine(2, "p d " & CStr(gh_scale(d_E_range)))
    io_ptr.PrintLine(2, "p x " & CStr(gh_scale(x_Time_range)))
    io_ptr.PrintLine(2, "p H " & CStr(gh_scale(H_m_item)))
    io_ptr.PrintLine(2, "p X " & CStr(gh_scale(X_m_scale)))
    io_ptr.PrintLine(2, "p P " & CStr(gh_scale(P_KP)))
    io_ptr.PrintLine(2, "p V " & CStr(gh_scale(V_KVP)))
    io_ptr.PrintLine(2, "p I " & CStr(gh_scale(I_KVI)))
    io_ptr.PrintLine(2, "p F " & CStr(gh_scale(F_FF)))
    io_ptr.PrintLine(2, "p W " & CStr(gh_scale(W_color)))
    io_ptr.PrintLine(2, "# end of graph data")

    io_ptr.Flush()
    io_ptr.Close()
    io_ptr.Dispose()

    mes_tmp = GLB15.rm.GetString("WritingGraphicData").ToString()
    If UTY_ErrBox(mes_tmp) <> 0 Then Exit Function

    ex_ghwrite = True

  End Function


  ''' <summary>
  ''' Copies current measurement state into gh_scale so a writer can save it; call it before
  ''' gh_filewrite. W_color is not set here and keeps its previous value.
  ''' </summary>
  Public Sub set_scale(ByRef MC As WGD.MesCond)

    ' Now is turned into text implicitly because Option Strict is off; x_gh_read later takes back
    ' only the first 15 characters of that line.
    day_data = Now

    gh_scale(R_S_SCALE) = WGD.WGDAT(WGD.TAUTUNE).RangeIdx
    gh_scale(Q_T_SCALE) = WGD.WGDAT(WGD.CURRENT).RangeIdx
    gh_scale(D_E_SCALE) = WGD.WGDAT(WGD.D_ERROR).RangeIdx
    gh_scale(h_m_disp) = MC.mes_item
    gh_scale(r_S_range) = WGD.WGDAT(WGD.TAUTUNE).RangeIdx
    gh_scale(q_T_range) = WGD.WGDAT(WGD.CURRENT).RangeIdx
    gh_scale(d_E_range) = WGD.WGDAT(WGD.D_ERROR).RangeIdx
    ' Forced to 0, so x_ghwrite emits 32 records (128 samples per trace), and x_gh_read reads the
    ' same 32 back.
    gh_scale(x_Time_range) = 0
    gh_scale(H_m_item) = MC.mes_item
    gh_scale(X_m_scale) = MC.sample_time
    gh_scale(P_KP) = CShort(GLB_user_data(0, 32))
    gh_scale(V_KVP) = CShort(GLB_user_data(0, 3))
    gh_scale(I_KVI) = CShort(GLB_user_data(0, 4))
    gh_scale(F_FF) = CShort(GLB_user_data(0, 33))

  End Sub


  ''' <summary>
  ''' Applies gh_scale to the measurement settings, undoing set_scale for the range indices and the
  ''' four GLB_user_data slots.
  ''' </summary>
  Public Sub parameter_set(ByRef MC As WGD.MesCond)

    ' Maps the time-range index to a sample time: 0 to 2 give 2, 3 gives 4, and anything else
    ' gives 10.
    If gh_scale(x_Time_range) <= 2 Then
      MC.sample_time = 2
    ElseIf gh_scale(x_Time_range) = 3 Then
      MC.sample_time = 4
    Else
      MC.sample_time = 10
    End If

    WGD.WGDAT(WGD.TAUTUNE).RangeIdx = gh_scale(R_S_SCALE)
    WGD.WGDAT(WGD.CURRENT).RangeIdx = gh_scale(Q_T_SCALE)
    WGD.WGDAT(WGD.D_ERROR).RangeIdx = gh_scale(D_E_SCALE)
    WGD.time_range = gh_scale(X_m_scale)
    GLB_user_data(0, 32) = gh_scale(P_KP)
    GLB_user_data(0, 3) = gh_scale(V_KVP)
    GLB_user_data(0, 4) = gh_scale(I_KVI)
    GLB_user_data(0, 33) = gh_scale(F_FF)

  End Sub


  ''' <summary>
  ''' Defaults used when a comma-separated file carries no parameter block. The display item follows
  ''' MC.mes_item, which ex_gh_read has just set from the header.
  ''' </summary>
  Public Sub typ_scale(ByRef MC As WGD.MesCond)

    gh_scale(R_S_SCALE) = 0 'VARIABLE'R,S(KSS)
    gh_scale(Q_T_SCALE) = 0 'VARIABLE'Q,T
    gh_scale(D_E_SCALE) = 0 'VARIABLE'D,E
    gh_scale(h_m_disp) = MC.mes_item
    gh_scale(r_S_range) = 0 'VARIABLE'r,s(KSS)
    gh_scale(q_T_range) = 0 'VARIABLE'q,t
    gh_scale(d_E_range) = 0 'VARIABLE'd,e
    gh_scale(x_Time_range) = 0
    gh_scale(H_m_item) = MC.mes_item
    gh_scale(X_m_scale) = 0
    gh_scale(P_KP) = 20
    gh_scale(V_KVP) = 100
    gh_scale(I_KVI) = 50
    gh_scale(F_FF) = 0

  End Sub

End Module
End Namespace
