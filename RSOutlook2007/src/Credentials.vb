''' <summary>
''' Dialog that asks for the RS server's address, channel number and protocol.
''' </summary>
Public Class Credentials

    Public ReadOnly Property Connection() As String
        Get
            Return TextBox1.Text.Trim
        End Get
    End Property

    Public ReadOnly Property Channel() As Integer
        Get
            ' CInt rounds a fractional spinner value to the nearest integer, with halves going to
            ' the even one.
            Return CInt(NumericUpDown1.Value)
        End Get
    End Property

    Public ReadOnly Property Protocol() As String
        Get
            Return ComboBox1.Text
        End Get
    End Property

    Private Sub Credentials_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Leading and trailing spaces of the saved address are dropped again when Connection reads
        ' the box.
        TextBox1.Text = My.Settings.Connection
        ' A saved channel outside the spinner's Minimum to Maximum range makes this assignment
        ' throw.
        NumericUpDown1.Value = My.Settings.ChannelNo
        ComboBox1.SelectedItem = My.Settings.Protocol
    End Sub
End Class
