''' <summary>
''' Dialog that lists a mail's attachments, to tick those that go to the CV database and those
''' attached to the contact. A read-only column of the table can't be ticked.
''' </summary>
Public Class ShowAttachments

    Public Sub New(ByVal attachments As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        DataGridView1.DataSource = attachments

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A tick still being edited is written to the table before the dialog closes.
        DataGridView1.EndEdit()
        BindingContext(DataGridView1.DataSource).EndCurrentEdit()
    End Sub
End Class
