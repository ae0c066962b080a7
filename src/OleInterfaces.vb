Imports System.Runtime.InteropServices

' Windows' OLE interfaces, declared here with only the members that BrowserWrapper implements or
' calls, and the vtable slots before them.
<ComImport(), Guid("00000118-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IOleClientSite
    ''' <summary>
    ''' Declaration order must match the COM vtable after IUnknown's three methods, since an
    ''' IUnknown-based interface is called by slot; moving or removing a line would send calls to
    ''' the wrong method.
    ''' </summary>
    Sub SaveObject()
    Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, ByRef ppmk As Object)
    Sub GetContainer(ByRef ppContainer As Object)
    Sub ShowObject()
    Sub OnShowWindow(ByVal fShow As Boolean)
    Sub RequestNewObjectLayout()
End Interface

<ComImport(), Guid("00000112-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IOleObject
    Sub SetClientSite(ByVal pClientSite As IOleClientSite)
End Interface

<ComImport(), Guid("B196B288-BAB4-101A-B69C-00AA00341D07"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IOleControl
    ''' <summary>
    ''' CONTROLINFO and MSG are passed as raw pointers, so neither structure is marshalled.
    ''' </summary>
    Sub GetControlInfo(ByVal pCI As IntPtr)
    Sub OnMnemonic(ByVal pMsg As IntPtr)
    ''' <summary>
    ''' The dispID identifies which of the container's ambient properties changed.
    ''' </summary>
    Sub OnAmbientPropertyChange(ByVal dispID As Integer)
End Interface
