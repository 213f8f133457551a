' Color dialog whose hook turns a left double-click into a sent Enter key, so a double-click can
' confirm the dialog; every message still reaches the base hook.
Imports System.Windows.Forms
Imports System.Security.Permissions

Public Class myColorDialog
    Inherits ColorDialog

    Private Const WM_LBUTTONDBLCLK As Integer = &H203

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Function HookProc(ByVal hWnd As System.IntPtr, ByVal msg As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As System.IntPtr

        If (msg = WM_LBUTTONDBLCLK) Then
            SendKeys.Send("{ENTER}")
        End If

        Return MyBase.HookProc(hWnd, msg, wParam, lParam)
    End Function

End Class
