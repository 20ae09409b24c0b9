Namespace htmlinterface
    ''' <summary>
    ''' The document's command target, through which the editor sends MSHTML's edit commands by
    ''' group and number. The members stand in vtable order, QueryStatus before Exec.
    ''' </summary>
    <Runtime.InteropServices.ComImport(), Runtime.InteropServices.Guid("b722bccb-4e68-101b-a2bc-00aa00404770"),
     Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IOleCommandTarget
        Sub QueryStatus(ByRef pguidCmdGroup As Guid, ByVal cCmds As UInt32, ByVal prgCmds As IntPtr, ByVal pCmdText As IntPtr)
        Sub Exec(ByRef pguidCmdGroup As Guid, ByVal nCmdID As UInt32, ByVal nCmdexecopt As UInt32, ByRef pvaIn As Object, ByRef pvaOut As Object)
    End Interface
End Namespace
