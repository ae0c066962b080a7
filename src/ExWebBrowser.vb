' Adds two things to a hosted ActiveX web browser control. ExWebBrowser watches the mouse-activate
' window message, reads which mouse buttons are down, raises MouseClick for each of them and turns
' the side buttons into back and forward navigation. BrowserWrapper makes itself the OLE client
' site of a given browser. It then answers the download-control ambient property with DLCTL flags.
' ScriptOn and ScriptOff set a flag and tell the browser that this property changed.
Imports System.Runtime.InteropServices
Public Class ExWebBrowser
    Inherits AxSHDocVw.AxWebBrowser

    ''' <summary>
    ''' WndProc counts any nonzero result as the button being down, because VB turns a nonzero Short
    ''' into True.
    ''' </summary>
    Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As VirtualKeyCodes) As Short '16 bit

    Enum VirtualKeyCodes
        VK_LBUTTON = 1
        VK_RBUTTON = 2
        VK_MBUTTON = 4
        VK_XBUTTON1 = 5
        VK_XBUTTON2 = 6
    End Enum

    Public Event MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    ''' <summary>
    ''' An exception from GoBack or GoForward is swallowed so that MouseClick is still raised.
    ''' </summary>
    Private Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.XButton1 Then Me.GoBack()
            If e.Button = MouseButtons.XButton2 Then Me.GoForward()
        Catch ex As Exception
        End Try
        RaiseEvent MouseClick(Me, e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' This message comes when a click activates the window. The button state is read here
        ' with GetAsyncKeyState, and MousePosition is turned into client coordinates.
        If m.Msg = &H21 Then 'MouseActivate Window Message
            Dim Pos As Point = PointToClient(MousePosition)
            Dim X As Integer = Pos.X
            Dim Y As Integer = Pos.Y
            ' Each button is checked on its own, so two buttons held together raise two events.
            ' Each event has a click count of 1 and a wheel delta of 0.
            If GetAsyncKeyState(VirtualKeyCodes.VK_LBUTTON) Then
                OnMouseClick(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, X, Y, 0))
            End If
            If GetAsyncKeyState(VirtualKeyCodes.VK_RBUTTON) Then
                OnMouseClick(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Right, 1, X, Y, 0))
            End If
            If GetAsyncKeyState(VirtualKeyCodes.VK_MBUTTON) Then
                OnMouseClick(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Middle, 1, X, Y, 0))
            End If
            If GetAsyncKeyState(VirtualKeyCodes.VK_XBUTTON1) Then
                OnMouseClick(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.XButton1, 1, X, Y, 0))
            End If
            If GetAsyncKeyState(VirtualKeyCodes.VK_XBUTTON2) Then
                OnMouseClick(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.XButton2, 1, X, Y, 0))
            End If
        End If
        ' The base handler always runs afterward, so the window still activates as usual.
        MyBase.WndProc(m)
    End Sub
End Class

<ClassInterface(ClassInterfaceType.AutoDispatch)> Public Class BrowserWrapper
    Inherits Control
    Implements IOleClientSite
    ''' <summary>
    ''' This starts as True, so scripts are allowed until ScriptOff is called.
    ''' </summary>
    Private ScriptEnable As Boolean = True

    Public AxWebBrowser As AxSHDocVw.AxWebBrowser
    Const DISPID_AMBIENT_DLCONTROL As Integer = -5512

    Sub New(ByVal WebBrowser As AxSHDocVw.AxWebBrowser)
        AxWebBrowser = WebBrowser
        ' Once this object is the client site, the control can ask it for ambient properties.
        ' AutoDispatch exposes DispidAmbientDlcontrol under DispId -5512 for that lookup.
        CType(AxWebBrowser.GetOcx, IOleObject).SetClientSite(Me)
    End Sub

    Public Sub ScriptOn()
        ScriptEnable = True
        OnAmbientPropertyChanged()
    End Sub

    Public Sub ScriptOff()
        ScriptEnable = False
        OnAmbientPropertyChanged()
    End Sub

    Private Sub IOleClientSite_GetContainer(ByRef ppContainer As Object) Implements IOleClientSite.GetContainer
        ppContainer = Me
    End Sub

    ''' <summary>
    ''' This member and the ones after it do nothing, and ppmk is left as it was passed.
    ''' </summary>
    Private Sub IOleClientSite_GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, ByRef ppmk As Object) Implements IOleClientSite.GetMoniker
    End Sub

    Private Sub IOleClientSite_OnShowWindow(ByVal fShow As Boolean) Implements IOleClientSite.OnShowWindow
    End Sub

    Private Sub IOleClientSite_RequestNewObjectLayout() Implements IOleClientSite.RequestNewObjectLayout
    End Sub

    Private Sub IOleClientSite_SaveObject() Implements IOleClientSite.SaveObject
    End Sub

    Private Sub IOleClientSite_ShowObject() Implements IOleClientSite.ShowObject
    End Sub

    ''' <summary>
    ''' ScriptOn gives SILENT Or DLIMAGES = &amp;H40000000 Or &amp;H10 = &amp;H40000010.
    ''' ScriptOff gives SILENT Or NO_SCRIPTS Or DLIMAGES = &amp;H40000090.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(DISPID_AMBIENT_DLCONTROL)> _
    Public Function DispidAmbientDlcontrol() As Integer
        If ScriptEnable = True Then
            Return DLCTL.SILENT Or DLCTL.DLIMAGES
        Else
            Return DLCTL.SILENT Or DLCTL.NO_SCRIPTS Or DLCTL.DLIMAGES
        End If
    End Function

    Private Sub OnAmbientPropertyChanged()
        ' This is called after ScriptEnable changes, so the control learns that DispId -5512 has a
        ' new value.
        CType(AxWebBrowser.Application, IOleControl).OnAmbientPropertyChange(DISPID_AMBIENT_DLCONTROL)
    End Sub
End Class

''' <summary>
''' These are bit flags that are combined with Or. OFFLINE and OFFLINEIFNOTCONNECTED have the same
''' value, which is the sign bit of Integer.
''' </summary>
Public Enum DLCTL
    BGSOUNDS = &H40
    DLIMAGES = &H10
    DOWNLOADONLY = &H800&
    FORCEOFFLINE = &H10000000
    NO_BEHAVIORS = &H8000
    NO_CLIENTPULL = &H20000000
    NO_DLACTIVEXCTLS = &H400&
    NO_FRAMEDOWNLOAD = &H1000&
    NO_JAVA = &H100&
    NO_METACHARSET = &H10000
    NO_RUNACTIVEXCTLS = &H200&
    NO_SCRIPTS = &H80&
    OFFLINE = -2147483648
    OFFLINEIFNOTCONNECTED = -2147483648
    PRAGMA_NO_CACHE = &H4000&
    RESYNCHRONIZE = &H2000&
    SILENT = &H40000000
    URL_ENCODING_DISABLE_UTF8 = &H20000
    URL_ENCODING_ENABLE_UTF8 = &H40000
    VIDEOS = &H20
End Enum
