Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Main form: takes the series definition chosen in FrmType, opens an old-series parameter file,
''' converts it with the new series' definition, saves the .fin and shows it in FrmResult.
''' </summary>
Public Class FrmMain

    ''' <summary>
    ''' Name of the chosen definition: def\&lt;name&gt;.def holds the old series' limits and encoders,
    ''' def\&lt;name&gt;.csv the new series' defaults and encoders. Shared, so the form that the
    ''' language switch creates keeps it.
    ''' </summary>
    Public Shared def_name As String

    ''' <summary>
    ''' Runs once per form instance. The definition picker is shown only while the shared def_name
    ''' is still Nothing, so after a language switch the new form skips it and reuses the
    ''' definitions already held in My.Application.
    ''' </summary>
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Font = AppFonts.MiddleFont(False)
        Dim culture_name As String = System.Threading.Thread.CurrentThread.CurrentUICulture.Name
        MnuEnglish.Checked = culture_name.StartsWith("en-")
        MnuJapanese.Checked = culture_name.StartsWith("ja-")

        If def_name Is Nothing Then
            Using frm As New FrmType()
                ' The path below is built from def_name after Exec returns True, so the picker has
                ' to have set def_name by then.
                If frm.Exec() Then
                    ' Plain string concatenation with no separator added, so Glb.DEF_DIR has to
                    ' supply the directory separators on both sides.
                    Dim path As String = My.Application.Info.DirectoryPath & Glb.DEF_DIR & def_name
                    Using sr As New TextFieldParser(path & Glb.DEF_EXT)
                        My.Application.m_a4_def_file.ReadFileStream(sr)
                    End Using
                    Using sr As New TextFieldParser(path & ".csv")
                        My.Application.m_a5_def_file.ReadFileStream(sr)
                    End Using
                Else
                    ' On cancel def_name stays Nothing, which leaves the label empty and Convert
                    ' disabled below.
                    MsgBox(My.Resources.A5ParamFile_GetParamValue_Nothing, MsgBoxStyle.Exclamation)
                End If
            End Using
        End If

        LblDef.Text = def_name
        CmdConvert.Enabled = def_name IsNot Nothing
        ' Combo items are added in list order, so a combo's SelectedIndex later indexes straight
        ' back into the same list to fetch the encoder key.
        For Each enc In My.Application.m_a4_def_file.m_A4enc_list
            CmbA4Enc.Items.Add(enc.Value)
        Next
        For Each enc In My.Application.m_a5_def_file.m_A5enc_list
            CmbA5Enc.Items.Add(enc.Value)
        Next
        ' Preselects the first encoder so a conversion has a selection without user action.
        If CmbA4Enc.Items.Count > 0 Then CmbA4Enc.SelectedIndex = 0
        If CmbA5Enc.Items.Count > 0 Then CmbA5Enc.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Reads the chosen old-series file, converts it with the chosen encoders, saves it and shows
    ''' the result. Cancelling either dialog exits before anything is read or written.
    ''' </summary>
    Private Sub CmdConvert_Click(sender As Object, e As EventArgs) Handles CmdConvert.Click
        Dim ofd As New OpenFileDialog With {.Filter = My.Resources.OpenFileDialog_A4Filter}
        If ofd.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' The save dialog opens in the source folder with the source name and a .fin extension,
        ' e.g. C:\data\x.prm gives x.fin in C:\data.
        Dim sfd As New SaveFileDialog With {.Filter = My.Resources.OpenFileDialog_A5Filter,
            .InitialDirectory = Path.GetDirectoryName(ofd.FileName),
            .FileName = Path.GetFileNameWithoutExtension(ofd.FileName) & ".fin"}
        If sfd.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        ShowStatus(My.Resources.Status_Read)
        ' A new object is created for each run and stored on My.Application, so nothing from an
        ' earlier conversion carries over.
        My.Application.m_a4_param_file = New A4ParamFile()
        Using sr As New TextFieldParser(ofd.FileName)
            My.Application.m_a4_param_file.ReadFileStream(sr)
        End Using

        ShowStatus(My.Resources.Status_Convert)
        My.Application.m_a5_param_file = New A5ParamFile()
        My.Application.m_a5_param_file.m_file_path = sfd.FileName
        ' The Key of each selected encoder entry is passed, not the text shown in the combo.
        ' Resolution is set before SetData reads the old file's values.
        My.Application.m_a5_param_file.SetResolution(My.Application.m_a4_def_file.m_A4enc_list(CmbA4Enc.SelectedIndex).Key,
                                                     My.Application.m_a5_def_file.m_A5enc_list(CmbA5Enc.SelectedIndex).Key)
        My.Application.m_a5_param_file.SetData(My.Application.m_a4_param_file)

        ShowStatus(My.Resources.Status_Save)
        My.Application.m_a5_param_file.SaveFile()
        ShowStatus(My.Resources.Status_End)

        Using frm As New FrmResult()
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ShowStatus(text As String)
        LblStatus.Text = text
        ' Refresh repaints now, since the whole conversion runs on the UI thread and no paint
        ' message is handled until the click handler returns.
        LblStatus.Refresh()
    End Sub

    Private Sub MnuEnglish_Click(sender As Object, e As EventArgs) Handles MnuEnglish.Click
        ' def_name is Shared, so the chosen definition survives the form that ReStartForm creates.
        My.Application.ReStartForm("en-US")
    End Sub

    Private Sub MnuJapanese_Click(sender As Object, e As EventArgs) Handles MnuJapanese.Click
        My.Application.ReStartForm("ja-JP")
    End Sub

    Private Sub MnuHelp_Click(sender As Object, e As EventArgs) Handles MnuHelp.Click
        ' Any failure to start the help file is shown as a warning instead of ending the program.
        Try
            Process.Start(Path.Combine(My.Application.Info.DirectoryPath, My.Resources.HelpFilePath))
        Catch ex As Exception
            MsgBox(My.Resources.HelpFileCantOpen, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub MnuAbout_Click(sender As Object, e As EventArgs) Handles MnuAbout.Click
        Using frm As New AboutBox()
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MnuExit_Click(sender As Object, e As EventArgs) Handles MnuExit.Click
        Me.Close()
    End Sub

End Class
