''' <summary>
''' Shows the statistics document that Form1's RetrieveStatistics button writes.
''' </summary>
Public Class OPOSXMLView

    Private Sub OPOSXMLView_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        TextBox1.Text = System.IO.File.ReadAllText(My.Application.Info.DirectoryPath & "\OPOSStatisticsSample.xml")

    End Sub
End Class
