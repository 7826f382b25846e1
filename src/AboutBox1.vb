''' <summary>
''' The add-in's name, version, copyright, company and description, from its assembly. Escape is the
''' same as the OK button.
''' </summary>
Public NotInheritable Class AboutBox1

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With My.Application.Info
            Me.Text = "About " & .ProductName
            LabelProductName.Text = .ProductName
            LabelVersion.Text = "Version " & .Version.ToString
            LabelCopyright.Text = .Copyright
            LabelCompanyName.Text = .CompanyName
            LabelDescription.Text = .Description
        End With
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
End Class
