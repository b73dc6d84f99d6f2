Imports Project1.Glb0

Namespace Project1
Partial Friend Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

    '一般パラメータ（GLB_GP_Para）の種別
    Private Const m_BlockKind As String = "PA"      'ブロック・プログラムのコマンド/データ（2 件で 1 行）
    Private Const m_BlockParaKind As String = "BP"  'ブロックパラメータ
    Private Const m_TaskKind As String = "TP"       'タスク
    Private Const m_CustomKind As String = "CS"     'カスタム有効
    Private Const m_GPKind As String = "GM"         '汎用

    ''' <summary>
    ''' Sets up the block and program editor grids (the ten ColItem columns, of which only RowNo and
    ''' Settings show), fills the lists from GLB_GP_Para and shows them.
    ''' </summary>
    Private Sub InitGridView()
        InitEditGridView(dgvBlockEdit)
        InitEditGridView(dgvProgEdit)
        GetGridData()
        DispDgvEditList()
        InitParaGridView()
    End Sub

    Private Sub InitEditGridView(ByVal dgv As DataGridView)
        With dgv
            .ColumnCount = [Enum].GetNames(GetType(ColItem)).Length
            .RowCount = 0
            .RowHeadersVisible = False
            .Columns(ColItem.RowNo).Name = rm.GetString("FrmGadj_dvgParam_1_No")
            .Columns(ColItem.RowNo).FillWeight = 8
            .Columns(ColItem.RowNo).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Settings).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns(ColItem.Settings).FillWeight = 92
            For i As Integer = 0 To .ColumnCount - 1
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(i).Visible = (i <= ColItem.Settings)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Splits GLB_GP_Para into the editor lists, in table order: the "PA" entries give two words
    ''' per block for the first Count_BCE blocks, then two per program step for Count_PCE steps;
    ''' "BP" the block parameters, "TP" the task parameters, "GM" the general ones; the custom list
    ''' takes the "CS" entries and those named in GLB_CustomParaList.
    ''' </summary>
    Private Sub GetGridData()
        Dim bce As New List(Of GridPara)
        Dim pce As New List(Of GridPara)
        Dim bp As New List(Of GridPara)
        Dim tp As New List(Of GridPara)
        Dim cp As New List(Of GridPara)
        Dim gp As New List(Of GridPara)

        For i As Integer = 0 To GLB_GP_ParaCount - 1
            Dim d As GridPara
            With GLB_GP_Para(i)
                ' Objects of no grid here (the gantry's 32-bit unsigned ones) are not taken into GridPara's Integer range.
                If .kind <> m_BlockKind AndAlso .kind <> m_BlockParaKind AndAlso .kind <> m_TaskKind AndAlso .kind <> m_GPKind AndAlso .kind <> m_CustomKind AndAlso Not IsCustomPara(.Assort, .No) Then Continue For
                d.main_index = .MainIndex
                d.sub_index = .SubIndex
                d.assortment = CStr(.Assort)
                d.no = CStr(.No)
                d.Name = .Name
                d.Value = .Value
                d.Type = .Type
                d.Unit = .Unit
                d.Attrib = CShort(.Attrib)
                d.min_data = .Min
                d.max_data = .Max
                d.eep = If(.Eep, 1, 0)
                d.Kind = .kind
                d.Index = i
            End With
            Select Case d.Kind
                Case m_BlockKind
                    If bce.Count < Count_BCE * 2 Then
                        bce.Add(d)
                    ElseIf pce.Count < Count_PCE * 2 Then
                        pce.Add(d)
                    End If
                Case m_BlockParaKind
                    bp.Add(d)
                Case m_TaskKind
                    tp.Add(d)
                Case m_GPKind
                    gp.Add(d)
                Case Else
                    If d.Kind = m_CustomKind OrElse IsCustomPara(CInt(d.assortment), CInt(d.no)) Then cp.Add(d)
            End Select
        Next

        GridDataBCE = bce.ToArray()
        GridDataPCE = pce.ToArray()
        GridDataBP = bp.ToArray()
        GridDataTP = tp.ToArray()
        GridDataCP = cp.ToArray()
        GridDataGP = gp.ToArray()
    End Sub

    Private Function IsCustomPara(ByVal Assort As Integer, ByVal No As Integer) As Boolean
        For i As Integer = 0 To GLB_CustomParaListCount - 1
            If GLB_CustomParaList(i).Assort = Assort AndAlso GLB_CustomParaList(i).No = No Then Return True
        Next
        Return False
    End Function

End Class
End Namespace
