' Stand-ins for the event argument classes of AxSHDocVw's DWebBrowserEvents2, with the fields that
' the program's handlers read and write.
Public Class DWebBrowserEvents2_DocumentCompleteEvent
    Public pDisp As Object
    Public uRL As Object

    Public Sub New(ByVal pDisp As Object, ByVal uRL As Object)
        Me.pDisp = pDisp
        Me.uRL = uRL
    End Sub
End Class

Public Class DWebBrowserEvents2_NewWindow2Event
    Public ppDisp As Object
    Public cancel As Boolean
End Class

Public Class DWebBrowserEvents2_NewWindow3Event
    Public ppDisp As Object
    Public cancel As Boolean
    Public dwFlags As Integer
    Public bstrUrlContext As String
    Public bstrUrl As String
End Class

Public Class DWebBrowserEvents2_CommandStateChangeEvent
    Public command As Integer
    Public enable As Boolean

    Public Sub New(ByVal command As Integer, ByVal enable As Boolean)
        Me.command = command
        Me.enable = enable
    End Sub
End Class
