' Dialog that centres itself on the primary screen when loaded, fills its title and version
' labels, and closes when the close button is clicked.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Class fAbout

    Private Sub fAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Centre our Form
        Dim iScreenWidth As Integer ' Screen Width
        Dim iScreenHeight As Integer ' Screen height

        'Position form at centre of screen
        iScreenWidth = CInt((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2)
        iScreenHeight = CInt((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)

        Me.Location = New Point(iScreenWidth, iScreenHeight)
        lblTitle.Text = "TORVOTEC GPS"
        lblVersion.Text = "Version: " + GeneralLib.AppVersionNumber(2)

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
