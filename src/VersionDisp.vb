''' <summary>
''' Version dialog of the Help menu: the program's name and version.
''' </summary>
Public Class VersionDisp

    Private Sub VersionDisp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelName.Text = My.Application.Info.ProductName
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub
End Class
