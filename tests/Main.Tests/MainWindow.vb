Imports System
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms

Friend Module MainWindow
    ''' <summary>The main window as the forms' constructors show it (My.Forms.Panaterm), without its start sequence
    ''' (the Load and Shown handlers that search the drives and open the connect dialog).</summary>
    Public Function QuietMainWindow() As Form
        Const Flags As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim forms As Object = Assembly.Load("Project1").GetType("My.MyProject", True).GetProperty("Forms", Flags).GetValue(Nothing)
        Dim main As Form = CType(forms.GetType().GetProperty("Panaterm", Flags).GetValue(forms), Form)
        Dim events = CType(GetType(Component).GetProperty("Events", Flags).GetValue(main), EventHandlerList)
        For Each key As String In {"LoadEvent", "ShownEvent"}
            events(GetType(Form).GetField(key, Flags).GetValue(Nothing)) = Nothing
        Next
        Return main
    End Function
End Module
