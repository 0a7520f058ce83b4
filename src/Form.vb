' Saves and restores a form's bounds and window state in a per-user registry key named from the
' application string and the form's Name. Bounds are written and applied only while the state is
' normal, so a maximised window keeps its last normal bounds. A minimised form is stored as normal,
' so it reopens at its last normal bounds. Missing values fall back to the form's current ones.
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class Form
    Public Shared Sub LoadSettings(ByRef Application As String, ByRef frm As System.Windows.Forms.Form)
        Dim objRegKey As RegistryKey

        ' OpenSubKey returns Nothing before the first save, which leaves the form as designed.
        objRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MiveVia\" & Application & "\Windows\" & frm.Name, True)

        If IsNothing(objRegKey) = False Then
            frm.WindowState = objRegKey.GetValue("WindowState", frm.WindowState)

            If frm.WindowState = FormWindowState.Normal Then
                frm.Left = objRegKey.GetValue("Left", frm.Left)
                frm.Top = objRegKey.GetValue("Top", frm.Top)
                frm.Height = objRegKey.GetValue("Height", frm.Height)
                frm.Width = objRegKey.GetValue("Width", frm.Width)
            End If

            objRegKey.Close()
        End If
    End Sub

    Public Shared Sub SaveSettings(ByRef Application As String, ByRef frm As System.Windows.Forms.Form)
        Dim objRegKey As RegistryKey

        objRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MiveVia\" & Application & "\Windows\" & frm.Name, True)
        If IsNothing(objRegKey) Then
            ' On the first save for this form, this creates the key and any missing parent keys.
            objRegKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\MiveVia\" & Application & "\Windows\" & frm.Name)
        End If

        If frm.WindowState = FormWindowState.Normal Then
            objRegKey.SetValue("Left", frm.Left)
            objRegKey.SetValue("Top", frm.Top)
            objRegKey.SetValue("Height", frm.Height)
            objRegKey.SetValue("Width", frm.Width)
        End If

        ' The state is stored as an integer, for example 2 for maximised, which LoadSettings reads
        ' back into WindowState.
        objRegKey.SetValue("WindowState", CType(If(frm.WindowState = FormWindowState.Minimized, FormWindowState.Normal, frm.WindowState), Integer))
        objRegKey.Close()
    End Sub
End Class
