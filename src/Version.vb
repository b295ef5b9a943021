''' <summary>
''' Version form: the program's name, version and copyright as the report header states them.
''' </summary>
Public Class Version

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
