' Tests save a form's or list view's settings under a fresh application name, then load them into
' new controls and check the results. xUnit makes a new instance for each test, so every test gets
' its own name. Saved values land under HKEY_CURRENT_USER at SOFTWARE\MiveVia\<App>\Windows\<form
' name>, which one test reads directly, and Dispose removes the whole application tree.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports Settings = MiveVia.Libraries.Settings

' Each test has its own application name, and its key is deleted when the test ends.
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' The "N" format gives 32 hex digits with no hyphens or braces, so each instance gets a
    ''' distinct key name.
    ''' </summary>
    Private ReadOnly App As String = "SettingsTests" & Guid.NewGuid().ToString("N")

    ''' <summary>
    ''' Adds one column per width, in order; with no widths the list view has no columns.
    ''' </summary>
    Private Shared Function NewListView(ParamArray widths() As Integer) As ListView
        Dim lvw As New ListView With {.Name = "lvwItems"}
        For Each w In widths
            lvw.Columns.Add("Column", w)
        Next
        Return lvw
    End Function

    <Fact>
    Public Sub FormKeepsItsBoundsAndState()
        Dim saved As New Form With {.Name = "frmMain", .Left = 110, .Top = 120, .Width = 330, .Height = 240}
        Settings.Form.SaveSettings(App, saved)
        ' Closed while minimised, it reopens normal at its last normal bounds.
        saved.WindowState = FormWindowState.Minimized
        ' This second save runs while minimised, and the bounds stored by the first save (110,
        ' 120, 330, 240) must survive it, as the asserts check.
        Settings.Form.SaveSettings(App, saved)
        Dim frm As New Form With {.Name = "frmMain", .WindowState = FormWindowState.Minimized}
        Settings.Form.LoadSettings(App, frm)
        Assert.Equal(FormWindowState.Normal, frm.WindowState)
        Assert.Equal({110, 120, 330, 240}, {frm.Left, frm.Top, frm.Width, frm.Height})
    End Sub

    <Fact>
    Public Sub ListViewKeepsItsColumnWidths()
        Dim frm As New Form With {.Name = "frmMain"}
        Settings.Listview.SaveSettings(App, frm, NewListView(70, 140, 210))
        ' The fourth column has no stored width and keeps its own.
        Dim lvw = NewListView(10, 10, 10, 55)
        Settings.Listview.LoadSettings(App, frm, lvw)
        Assert.Equal({70, 140, 210, 55}, lvw.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Width))
    End Sub

    <Fact>
    Public Sub MaximisedFormKeepsItsLastNormalBounds()
        Dim frm As New Form With {.Name = "frmMain", .Left = 110}
        Settings.Form.SaveSettings(App, frm)
        frm.WindowState = FormWindowState.Maximized
        frm.Left = 5
        Settings.Form.SaveSettings(App, frm)
        Using key = Registry.CurrentUser.OpenSubKey("SOFTWARE\MiveVia\" & App & "\Windows\frmMain")
            ' Maximized is stored as the integer 2. Left is still 110 from the first save, not the
            ' 5 set while maximised.
            Assert.Equal({2, 110}, {key.GetValue("WindowState"), key.GetValue("Left")})
        End Using

        Dim other As New Form With {.Name = "frmMain", .Left = 15}
        Settings.Form.LoadSettings(App, other)
        ' Only the state is restored here. Left stays at the new form's own 15, not the stored
        ' 110.
        Assert.Equal({FormWindowState.Maximized, 15}, {other.WindowState, other.Left})
    End Sub

    <Fact>
    Public Sub LoadingBeforeAnySaveChangesNothing()
        Dim frm As New Form With {.Name = "frmMain", .Left = 15, .Width = 350}
        Dim lvw = NewListView(45)
        ' No key exists yet for this App, so both loads must leave the form and column values as
        ' constructed.
        Settings.Form.LoadSettings(App, frm)
        Settings.Listview.LoadSettings(App, frm, lvw)
        Assert.Equal({15, 350, 45}, {frm.Left, frm.Width, lvw.Columns(0).Width})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing False means no exception is thrown when the key is absent, as happens when a
        ' test never saved.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\MiveVia\" & App, False)
    End Sub
End Class
