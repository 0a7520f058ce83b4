' A form with a list view that keeps its place, size, state and column widths between runs.
Imports System.Windows.Forms
Imports Settings = MiveVia.Libraries.Settings

Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Every load and save passes this name, so loads find only values saved under the same name.
    ''' </summary>
    Private Const App As String = "SettingsExample"
    Private ReadOnly lvwFiles As New ListView With {.Name = "lvwFiles", .View = View.Details, .Dock = DockStyle.Fill}

    Public Sub New()
        Name = "frmMain"
        Text = "Settings example"
        lvwFiles.Columns.Add("Name", 150)
        lvwFiles.Columns.Add("Size", 80)
        lvwFiles.Columns.Add("Modified", 120)
        Controls.Add(lvwFiles)
    End Sub

    ''' <summary>
    ''' Settings are applied after MyBase.OnLoad, so any Load handlers still see the constructor's
    ''' sizes and column widths.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Settings.Form.LoadSettings(App, Me)
        Settings.Listview.LoadSettings(App, Me, lvwFiles)
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Both saves run before MyBase.OnFormClosing raises FormClosing, so they happen even if a
        ' handler then cancels the close.
        Settings.Form.SaveSettings(App, Me)
        Settings.Listview.SaveSettings(App, Me, lvwFiles)
        MyBase.OnFormClosing(e)
    End Sub

    Public Shared Sub Main()
        Application.Run(New frmMain())
    End Sub
End Class
