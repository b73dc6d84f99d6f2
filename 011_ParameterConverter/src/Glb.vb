''' <summary>
''' Shared constants; DEF_DIR already includes leading and trailing backslashes.
''' </summary>
Public Class Glb
    ' Directory name
    Public Const DEF_DIR As String = "\def\"

    ' Data file extension
    Public Const DEF_EXT As String = ".def"

End Class
