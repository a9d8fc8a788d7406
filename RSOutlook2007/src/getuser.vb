' Dialog that sets RSModel.ShortUsername. Names from the Users table are offered as autocomplete
' suggestions, and the typed name is looked up in them. An unknown name or the second button sets
' "Outlook" instead. The sorted view is built on Load and disposed when either button closes the
' form.
Imports System
Imports System.Data
Public Class GetUser
    Private RSModel As RSModel
    Private dvUsers As DataView

    Public Sub New(ByRef model As RSModel)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.RSModel = model

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub GetUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        dvUsers = New DataView(RSModel.dsData.Tables("Users"))
        dvUsers.Sort = "Username"

        Dim dvRow As DataRowView
        Dim userAuto As New AutoCompleteStringCollection
        For Each dvRow In dvUsers
            userAuto.Add(dvRow("Username").ToString.Trim)
        Next

        TextBox1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        TextBox1.AutoCompleteSource = AutoCompleteSource.CustomSource
        TextBox1.AutoCompleteCustomSource = userAuto
        TextBox1.SelectAll()
        TextBox1.Focus()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Find depends on the Username sort set in Load and returns -1 when no row's Username
        ' equals the trimmed text.
        Dim index As Integer = dvUsers.Find(TextBox1.Text.Trim)
        If index = -1 Then
            RSModel.ShortUsername = "Outlook"
        Else
            RSModel.ShortUsername = dvUsers(index).Item("ShortUser").ToString
        End If
        dvUsers.Dispose()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RSModel.ShortUsername = "Outlook"
        dvUsers.Dispose()
        Me.Close()
    End Sub
End Class
