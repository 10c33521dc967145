' Help dialog that centres itself on the primary screen when loaded, using half the spare width
' and height, and closes when Button1 is clicked.
Option Strict On
Option Explicit On

Imports System.Windows.Forms


Public Class fGALBERA_Help

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub fGALBERA_Help_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Centre our Form
        Dim iScreenWidth As Integer ' Screen Width
        Dim iScreenHeight As Integer ' Screen height

        'Position form at centre of screen
        iScreenWidth = CInt((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2)
        iScreenHeight = CInt((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)

        Me.Location = New Point(iScreenWidth, iScreenHeight)

    End Sub

End Class
