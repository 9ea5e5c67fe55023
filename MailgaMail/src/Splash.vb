''' <summary>
''' Puts DataArea.Title1 into the title label when the splash form loads.
''' </summary>
Public Class Splash
    Private Sub Splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblTitle.Text = DataArea.Title1
    End Sub
End Class
