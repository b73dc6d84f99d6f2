Option Strict Off
Option Explicit On
Namespace Project1
''' <summary>
''' The first-run copy of the program's data: the lists of files and folders (relative to the exe
''' folder) that go to the data folder and to the documents folder, read from the INI's
''' [AppDataFile], [AppDataFolder], [MyDocuFile] and [MyDocuFolder] sections (Path1, Path2, …),
''' and the check of which of the four parts are already in place (GLB_InstFin).
''' </summary>
Module copy

    ''' <summary>Reads the four lists. False when the INI is missing.</summary>
    Public Function COPY_GetList() As Boolean
        Dim ini As String = UTY_AppFullPath(GLB_StrIniName)
        If Not My.Computer.FileSystem.FileExists(ini) Then Return False
        Dim l As List(Of String)
        l = ReadList("AppDataFile", ini)
        GLB_AD_FileListCount = l.Count - 1
        GLB_AD_FileList = l.ConvertAll(Function(p) New FileList With {.Path = p}).ToArray()
        l = ReadList("AppDataFolder", ini)
        GLB_AD_FolderListCount = l.Count - 1
        GLB_AD_FolderList = l.ConvertAll(Function(p) New FolderList With {.Path = p}).ToArray()
        l = ReadList("MyDocuFile", ini)
        GLB_MD_FileListCount = l.Count - 1
        GLB_MD_FileList = l.ConvertAll(Function(p) New FileList With {.Path = p}).ToArray()
        l = ReadList("MyDocuFolder", ini)
        GLB_MD_FolderListCount = l.Count - 1
        GLB_MD_FolderList = l.ConvertAll(Function(p) New FolderList With {.Path = p}).ToArray()
        Return True
    End Function

    ''' <summary>Path1, Path2, … of Section up to the first one missing.</summary>
    Private Function ReadList(ByVal Section As String, ByVal Ini As String) As List(Of String)
        Dim l As New List(Of String)
        Dim s As String = ""
        Do While IniFil.GetInifileString(Section, "Path" & (l.Count + 1), s, Ini, "") > 0
            l.Add(s)
        Loop
        Return l
    End Function

    ''' <summary>
    ''' Marks each of the four parts finished when everything it lists stands at its destination,
    ''' and returns True when all four are.
    ''' </summary>
    Public Function InstallCompleted() As Boolean
        With GLB_InstFin
            .AD_File = True
            For i As Integer = 0 To GLB_AD_FileListCount
                If Not My.Computer.FileSystem.FileExists(UTY_AppDataFullPath(GLB_AD_FileList(i).Path)) Then .AD_File = False
            Next
            .AD_Folder = True
            For i As Integer = 0 To GLB_AD_FolderListCount
                If Not My.Computer.FileSystem.DirectoryExists(UTY_AppDataFullPath(GLB_AD_FolderList(i).Path)) Then .AD_Folder = False
            Next
            .MD_File = True
            For i As Integer = 0 To GLB_MD_FileListCount
                If Not My.Computer.FileSystem.FileExists(UTY_MyDocuFullPath(GLB_MD_FileList(i).Path)) Then .MD_File = False
            Next
            .MD_Folder = True
            For i As Integer = 0 To GLB_MD_FolderListCount
                If Not My.Computer.FileSystem.DirectoryExists(UTY_MyDocuFullPath(GLB_MD_FolderList(i).Path)) Then .MD_Folder = False
            Next
            Return .AD_File AndAlso .AD_Folder AndAlso .MD_File AndAlso .MD_Folder
        End With
    End Function

    ''' <summary>Copies Src over Dst, making Dst's folder. False when it fails.</summary>
    Public Function COPY_CopyFile(ByVal Src As String, ByVal Dst As String) As Boolean
        Try
            My.Computer.FileSystem.CopyFile(Src, Dst, True)
            Return True
        Catch ex As Exception
            FrmLog.log("COPY_CopyFile:" & Src & " -> " & Dst & " : " & ex.Message, 1)
            Return False
        End Try
    End Function

End Module
End Namespace
