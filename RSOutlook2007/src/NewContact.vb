''' <summary>
''' Dialog that edits a new Contacts row of the model: names, e-mail address and sector.
''' </summary>
Public Class NewContact
    Private RSModel As RSModel
    Private edrContact As DataRow

    Public Sub New(ByRef model As RSModel)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.RSModel = model

    End Sub

    ''' <summary>
    ''' Shows the contact of that key, and the sectors to pick from.
    ''' </summary>
    Public Sub Contact(ByVal contactId As String)
        edrContact = RSModel.dsData.Tables("Contacts").Rows.Find(contactId)
        TextBox1.Text = edrContact("FirstName").ToString
        TextBox2.Text = edrContact("LastName").ToString
        TextBox3.Text = edrContact("DisplayName").ToString
        TextBox4.Text = edrContact("Email").ToString
        ComboBox1.DataSource = RSModel.dsData.Tables("Sectors")
        ComboBox1.DisplayMember = "Sector"
        ComboBox1.ValueMember = "SectorId"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        edrContact("FirstName") = TextBox1.Text.Trim
        edrContact("LastName") = TextBox2.Text.Trim
        edrContact("DisplayName") = TextBox3.Text.Trim
        edrContact("Email") = TextBox4.Text.Trim
        If ComboBox1.SelectedValue IsNot Nothing Then edrContact("SectorId") = ComboBox1.SelectedValue
    End Sub
End Class
