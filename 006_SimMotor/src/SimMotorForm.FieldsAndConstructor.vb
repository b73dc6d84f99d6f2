' Holds the form's shared state: one SimMotorDll instance, color palettes, two fixed numeric
' tables, a table of chart image save formats, and status and zoom flags, along with the
' constructor and disposal logic. All fields are set by initializers when the form object is
' created, before the constructor body runs, so the tables and the DLL object are ready even while
' InitializeComponent builds the controls. Dispose releases the component container before handing
' off to the base form.
Imports System.Math
Imports System.Security.Permissions

Imports SimMotorDLL
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created together with the form, so a single DLL object serves the form for its whole
    ''' lifetime.
    ''' </summary>
    Private m_SimMotorDll As SimMotorDLL.SimMotorDll = New SimMotorDLL.SimMotorDll
    ''' <summary>
    ''' Eight colors: the first four are dark shades and the last four are the matching lighter
    ''' shades in the same order, so entries i and i+4 pair up.
    ''' </summary>
    Private wdColor() As Color = {Color.DarkGreen, Color.DarkBlue, Color.DarkRed, Color.DarkMagenta, _
                                  Color.Green, Color.Blue, Color.Red, Color.Magenta}
    ''' <summary>
    ''' Four entries alternating red and dark red.
    ''' </summary>
    Private fdColor() As Color = {Color.Red, Color.DarkRed, Color.Red, Color.DarkRed}
    ''' <summary>
    ''' 43 rows of five integers. Column one takes only 0, 1 or 2, and column two rises within each
    ''' of those groups (group 2 has no entry 13). Column three is only ever 0 or 1, and column five
    ''' never exceeds column four, e.g. {1, 7, 1, 10000, 10000}, where the two are equal.
    ''' </summary>
    Private prList(,) As Integer = _
             {{0, 4, 0, 10000, 250}, _
              {1, 0, 0, 30000, 320}, _
              {1, 1, 1, 32767, 180}, _
              {1, 2, 1, 10000, 310}, _
              {1, 3, 0, 5, 0}, _
              {1, 4, 0, 2500, 126}, _
              {1, 5, 1, 30000, 380}, _
              {1, 6, 1, 32767, 180}, _
              {1, 7, 1, 10000, 10000}, _
              {1, 8, 0, 5, 0}, _
              {1, 9, 0, 2500, 126}, _
              {1, 10, 0, 1000, 300}, _
              {1, 11, 0, 6400, 50}, _
              {1, 12, 0, 1000, 0}, _
              {1, 13, 0, 6400, 0}, _
              {1, 14, 0, 1, 1}, _
              {1, 15, 0, 10, 0}, _
              {1, 16, 0, 10000, 50}, _
              {1, 17, 0, 20000, 50}, _
              {1, 18, 0, 20000, 33}, _
              {1, 19, 0, 10000, 33}, _
              {2, 1, 0, 5000, 5000}, _
              {2, 2, 0, 20, 2}, _
              {2, 3, 0, 99, 0}, _
              {2, 4, 0, 5000, 5000}, _
              {2, 5, 0, 20, 2}, _
              {2, 6, 0, 99, 0}, _
              {2, 7, 0, 5000, 5000}, _
              {2, 8, 0, 20, 2}, _
              {2, 9, 0, 99, 0}, _
              {2, 10, 0, 5000, 5000}, _
              {2, 11, 0, 20, 2}, _
              {2, 12, 0, 99, 0}, _
              {2, 14, 0, 2000, 0}, _
              {2, 15, 0, 1000, 0}, _
              {2, 16, 0, 2000, 0}, _
              {2, 17, 0, 1000, 0}, _
              {2, 18, 0, 2000, 0}, _
              {2, 19, 0, 1000, 0}, _
              {2, 20, 0, 2000, 0}, _
              {2, 21, 0, 1000, 0}, _
              {2, 22, 0, 10000, 0}, _
              {2, 23, 0, 10000, 0}}
    ''' <summary>
    ''' 32 rows of five values, declared As Object, so each integer is boxed and must be converted
    ''' before arithmetic. Going down the rows, columns one, two and five strictly rise while
    ''' columns three and four never rise, e.g. the first row {20, 15, 3700, 1500, 25} against the
    ''' last {9000, 5000, 20, 5, 10500}.
    ''' </summary>
    Private RTAT_gain(,) As Object = {{20, 15, 3700, 1500, 25}, _
                                    {25, 20, 2800, 1100, 30}, _
                                    {30, 25, 2200, 900, 40}, _
                                    {40, 30, 1900, 800, 45}, _
                                    {45, 35, 1600, 600, 55}, _
                                    {55, 45, 1200, 500, 70}, _
                                    {75, 60, 900, 400, 95}, _
                                    {95, 75, 700, 300, 120}, _
                                    {115, 90, 600, 300, 140}, _
                                    {140, 110, 500, 200, 175}, _
                                    {175, 140, 400, 200, 220}, _
                                    {320, 180, 310, 126, 380}, _
                                    {390, 220, 250, 103, 460}, _
                                    {480, 270, 210, 84, 570}, _
                                    {630, 350, 160, 65, 730}, _
                                    {720, 400, 140, 57, 840}, _
                                    {900, 500, 120, 45, 1050}, _
                                    {1080, 600, 110, 38, 1260}, _
                                    {1350, 750, 90, 30, 1570}, _
                                    {1620, 900, 80, 25, 1880}, _
                                    {2060, 1150, 70, 20, 2410}, _
                                    {2510, 1400, 60, 16, 2930}, _
                                    {3050, 1700, 50, 13, 3560}, _
                                    {3770, 2100, 40, 11, 4400}, _
                                    {4490, 2500, 40, 9, 5240}, _
                                    {5000, 2800, 35, 8, 5900}, _
                                    {5600, 3100, 30, 7, 6500}, _
                                    {6100, 3400, 30, 7, 7100}, _
                                    {6600, 3700, 25, 6, 7700}, _
                                    {7200, 4000, 25, 6, 8400}, _
                                    {8100, 4500, 20, 5, 9400}, _
                                    {9000, 5000, 20, 5, 10500}}
    Private m_ampName As String = ""
    Private m_motorName As String = ""

    Private measureDate As String = ""
    Private WaveStatus As Integer = 0
    Private FFTStatus As Integer = 0
    ''' <summary>
    ''' Each row pairs a filter label and a file mask with a chart format. Because the array is
    ''' String, the ChartImageFormat value is stored as the text of its numeric value and has to be
    ''' converted back before use.
    ''' </summary>
    Private SaveKind(,) As String = {{"Bitmap Format(*.bmp)", "*.bmp", ChartImageFormat.Bmp}, _
                                 {"EMF Format(*.emf)", "*.emf", ChartImageFormat.Emf}, _
                                 {"GIF Format(*.gif)", "*.gif", ChartImageFormat.Gif}, _
                                 {"PNG Format(*.png)", "*.png", ChartImageFormat.Png}, _
                                 {"Tiff Format(*.tif)", "*.tif", ChartImageFormat.Tiff}}

    Private zoomf As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base form is disposed even if disposing the component container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone; the Nothing check covers a form that has no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class
