' A stand-in for the Windows shell's Shell.Application object, which the tray menu's
' デスクトップの表示 makes with CreateObject("Shell.Application"). On Windows that is a COM object
' of the shell; there is no COM here, so CreateObject makes this class of the program by its ProgId.
' The Windows desktop is not rebuilt: ToggleDesktop minimises the program's own open windows, and
' on the next call, when they are all minimised, restores them.
<Runtime.InteropServices.ProgId("Shell.Application")>
Public Class ShellApplication
    Public Sub ToggleDesktop()
        Dim shown As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
        Dim state As FormWindowState = If(shown.All(Function(f) f.WindowState = FormWindowState.Minimized),
                                          FormWindowState.Normal, FormWindowState.Minimized)
        For Each f As Form In shown
            f.WindowState = state
        Next
    End Sub
End Class
