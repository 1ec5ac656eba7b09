''' <summary>
''' The about dialog of a product: its name, display version, copyright and description.
''' </summary>
Public Class SolvofenAboutForm

    Public Sub New(productCode As SolvofenProductCode)
        InitializeComponent()
        Dim productName As String = Net.SolvofenProductInformation.GetProductName(productCode)
        Me.Text = "About " & productName
        Me.LabelProductName.Text = productName
        Me.LabelVersion.Text = Net.SolvofenProductInformation.GetDisplayVersion(productCode, SolvofenVersionDisplayFormats.ProductName_VersionText_VersionNumber)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.TextBoxDescription.Text = Net.SolvofenProductInformation.GetProductDescription(productCode)
    End Sub

End Class
