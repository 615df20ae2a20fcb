Public NotInheritable Class FrmAbout
    Public Sub New()

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

    End Sub

    Private Sub FrmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Initialize the AboutBox to display the product information from the assembly information.
        ' Change assembly information settings for your application through either:
        ' - Project->Properties->Application->Assembly Information
        ' - AssemblyInfo.vb
        Text = "About"
        LabelProductName.Text = My.Application.Info.ProductName
        LabelVersion.Text = $"Version {My.Application.Info.Version.ToString}"
        LabelCopyright.Text = My.Application.Info.Copyright
        LabelCompanyName.Text = My.Application.Info.CompanyName
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' Esc also triggers this button; Close is needed when the form is shown modeless, where
        ' DialogResult alone does not close it.
        Me.Close()
    End Sub

End Class
