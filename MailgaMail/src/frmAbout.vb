''' <summary>
''' On load, shows the title and the assembly version on two lines, adding the registered name as a
''' third line in RegMode.
''' </summary>
Public Class frmAbout
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblAbout.Text = DataArea.Title & vbNewLine & "Version " & My.Application.Info.Version.ToString
        If DataArea.RegMode Then
            lblAbout.Text = lblAbout.Text & vbNewLine & DataArea.RegName
        End If
    End Sub
End Class
