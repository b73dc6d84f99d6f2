Imports System.Management


Namespace Project1
''' <summary>
''' Is to detect that USB to devices that Windows recognizes, etc. were removed.
''' 
''' The following to the form are implemented.
''' <code>
''' Private ReadOnly _usbWatcher As New USBWatcher()
''' 
''' Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
'''
'''     'Example of implementation of the event (lambda expressions)
'''     '(If sender, e single event, but is treated as a two-event)
'''     Dim insertAction As EventArrivedEventHandler = _
'''         Sub(sender, e)
'''             Logger.Write("inserted." &amp; _usbWatcher.WhoUSBControllerDevice(e)(0).Name)
'''         End Sub
'''
'''     Dim removeAction As EventArrivedEventHandler = _
'''         Sub(sender, e)
'''             Logger.Write("removed." &amp; _usbWatcher.WhoUSBControllerDevice(e)(0).Name)
'''         End Sub
'''
'''     '2 to the argument of the event, it reads the value as e.
'''     _usbWatcher.AddUSBEventWatcher(insertAction, removeAction, new TimeSpan(0, 0, 3))
''' End Sub
''' 
''' Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
'''     'Is not released in automatically, because it is necessary to release explicitly
'''     _usbWatcher.Dispose()
''' End Sub
''' </code>
''' </summary>
Public Class UsbWatcher
    Implements IDisposable

    ''' <summary>
    ''' Each watcher stays Nothing unless its handler was supplied.
    ''' </summary>
    Private insertWatcher As ManagementEventWatcher = Nothing
    Private removeWatcher As ManagementEventWatcher = Nothing


    ''' <summary>
    ''' Information on a USB device managed by Windows.
    ''' </summary>
    Public Structure USBControllerDevice
        ''' <summary>The ID of the device</summary>
        Public DeviceID As String
        ''' <summary>The name of the device</summary>
        Public Name As String
        ''' <summary>The name of the USB controller</summary>
        Public Antecedent As String
        ''' <summary>The name of the USB device</summary>
        Public Dependent As String
        ''' <summary>VendorID code</summary>
        Public VendorID As String
        ''' <summary>ProductID code</summary>
        Public ProductID As String
        Public Service As String
        Public ClassGuid As Guid
    End Structure

    ''' <summary>
    ''' USB device monitoring start.
    ''' </summary>
    ''' <param name="usbInsertHandler">Event in the case is taken from the USB device inserted</param>
    ''' <param name="usbRemoveHandler">Event when removing takes away the USB device from</param>
    ''' <param name="withinInterval">Interval detects the USB device</param>
    ''' <returns>Whether or not a successful boot</returns>
    Public Function AddUSBEventWatcher(ByVal usbInsertHandler As EventArrivedEventHandler, ByVal usbRemoveHandler As EventArrivedEventHandler, ByVal withinInterval As TimeSpan) As Boolean
        ' On failure, any watcher already started is stopped and False is returned.
        Try
            Dim scope As New ManagementScope("root\CIMV2")
            scope.Options.EnablePrivileges = True

            If usbInsertHandler IsNot Nothing Then
                ' withinInterval is the WMI polling interval, so an event can be reported up to
                ' that long after the change, e.g. 3 seconds.
                Dim insertQuery As New WqlEventQuery("__InstanceCreationEvent", withinInterval, "TargetInstance isa 'Win32_USBControllerDevice'")

                insertWatcher = New ManagementEventWatcher(scope, insertQuery)
                AddHandler insertWatcher.EventArrived, usbInsertHandler

                insertWatcher.Start()
            End If

            If usbRemoveHandler IsNot Nothing Then
                Dim removeQuery As New WqlEventQuery("__InstanceDeletionEvent", withinInterval, "TargetInstance isa 'Win32_USBControllerDevice'")

                removeWatcher = New ManagementEventWatcher(scope, removeQuery)
                AddHandler removeWatcher.EventArrived, usbRemoveHandler

                removeWatcher.Start()
            End If

            Return True
        Catch ex As Exception
            RemoveUSBEventWatcher()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' In the removed and input events of USB device,
    ''' determine c USBControllerDevice for.
    ''' </summary>
    ''' <param name="e">USB event</param>
    ''' <returns>c USBControllerDevice</returns>
    Public Function WhoUSBControllerDevice(ByVal e As EventArrivedEventArgs) As USBControllerDevice()
        ' Returns at least one element, or Nothing when reading the event throws.
        Dim target As ManagementBaseObject = e.NewEvent("TargetInstance")
        Dim deviceList As New List(Of USBControllerDevice)

        Try
            If target IsNot Nothing AndAlso target.ClassPath.ClassName = "Win32_USBControllerDevice" Then

                ' Text after the first '=' of the WMI object path, including its quotes, so
                ' Dependent can be used directly as a WQL string literal.
                Dim Antecedent As String = target("Antecedent").ToString.Split("=")(1)
                Dim Dependent As String = target("Dependent").ToString.Split("=")(1)
                ' The pattern matches upper-case hex only.
                Dim usbIdMatch As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Dependent, "VID_[0-9|A-F]{4}&PID_[0-9|A-F]{4}")

                If usbIdMatch.Success Then

                    ' Offsets follow the fixed layout "VID_xxxx&PID_xxxx": VID at 4, PID at 13.
                    ' "VID_1A2B&PID_3C4D" gives 6699 and 15437.
                    Dim VendorID As UInt16 = Convert.ToUInt16(usbIdMatch.Value.Substring(4, 4), 16)
                    Dim ProductID As UInt16 = Convert.ToUInt16(usbIdMatch.Value.Substring(13, 4), 16)
                    Dim usbInfo As USBControllerDevice

                    ' On insertion the PnP entity can still be queried for name and service; on
                    ' removal only the IDs from the event are available.
                    If e.NewEvent.ClassPath.ClassName = "__InstanceCreationEvent" Then
                        Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_PnPEntity WHERE DeviceID=" & Dependent)
                        Using moc As ManagementObjectCollection = searcher.Get()

                        If moc IsNot Nothing AndAlso moc.Count > 0 Then
                            For Each obj In moc
                                ' Reset each time so no field carries over from the previous
                                ' device.
                                usbInfo = Nothing
                                usbInfo.DeviceID = obj("DeviceID").ToString()
                                usbInfo.Name = CStr(obj("Name"))
                                usbInfo.Antecedent = Antecedent
                                usbInfo.Dependent = Dependent
                                ' The UInt16 value is stored as decimal text, e.g. "6699", not
                                ' hex.
                                usbInfo.VendorID = VendorID
                                usbInfo.ProductID = ProductID
                                usbInfo.Service = CStr(obj("Service"))
                                If obj("ClassGuid") IsNot Nothing Then usbInfo.ClassGuid = New Guid(obj("ClassGuid").ToString())

                                deviceList.Add(usbInfo)
                            Next
                        End If
                        End Using
                        End Using
                    Else
                        usbInfo = Nothing
                        usbInfo.Antecedent = Antecedent
                        usbInfo.Dependent = Dependent
                        usbInfo.VendorID = VendorID
                        usbInfo.ProductID = ProductID

                        deviceList.Add(usbInfo)
                    End If
                End If
            End If
        Catch ex As Exception
            ' A failed WMI query makes the whole result Nothing.
            Return Nothing
        End Try

        ' A default entry keeps index 0 valid for callers; its fields are then Nothing.
        If deviceList.Count = 0 Then deviceList.Add(Nothing)

        Return deviceList.ToArray()
    End Function

    ''' <summary>Only Dispose() called in that case.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Must be called explicitly; otherwise the watchers keep running.
        RemoveUSBEventWatcher()
    End Sub

    ''' <summary>
    ''' To stop the detection of USB devices.
    ''' </summary>
    Private Sub RemoveUSBEventWatcher()
        If insertWatcher IsNot Nothing Then
            ' Each watcher is set to Nothing after Stop, so repeated calls do nothing.
            insertWatcher.Stop()
            insertWatcher.Dispose()
            insertWatcher = Nothing
        End If
        If removeWatcher IsNot Nothing Then
            removeWatcher.Stop()
            removeWatcher.Dispose()
            removeWatcher = Nothing
        End If
    End Sub
End Class
End Namespace
