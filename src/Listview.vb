' Saves and restores ListView column widths in a subkey below the form's window key, with one
' value per column named "Width " plus its zero-based index. Columns are matched by position, so
' reordering or inserting columns shifts which stored width each one gets. A column with no stored
' value keeps its width.
Imports System
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class Listview
    Public Shared Sub LoadSettings(ByRef Application As String, ByRef frm As System.Windows.Forms.Form, ByRef lvw As System.Windows.Forms.ListView)
        Dim objRegKey As RegistryKey
        Dim intColumn As Integer

        objRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MiveVia\" & Application & "\Windows\" & frm.Name & "\" & lvw.Name, True)

        If IsNothing(objRegKey) = False Then
            For intColumn = 0 To lvw.Columns.Count - 1
                ' For example, the third column reads "Width 2" and defaults to its current width.
                lvw.Columns(intColumn).Width = objRegKey.GetValue("Width " & intColumn, lvw.Columns(intColumn).Width)
            Next
            objRegKey.Close()
        End If
    End Sub

    Public Shared Sub SaveSettings(ByRef Application As String, ByRef frm As System.Windows.Forms.Form, ByRef lvw As System.Windows.Forms.ListView)
        Dim objRegKey As RegistryKey
        Dim intColumn As Integer

        objRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MiveVia\" & Application & "\Windows\" & frm.Name & "\" & lvw.Name, True)

        If IsNothing(objRegKey) Then
            ' This also creates the form's key if the form was never saved.
            objRegKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\MiveVia\" & Application & "\Windows\" & frm.Name & "\" & lvw.Name)
        End If

        For intColumn = 0 To lvw.Columns.Count - 1
            objRegKey.SetValue("Width " & intColumn, lvw.Columns(intColumn).Width)
        Next

        objRegKey.Close()
    End Sub
End Class
