''' <summary>
''' Exercises the compose-window ribbon, Ribbon2, which looks up the mail's first recipient instead
''' of its sender. Windows open with Open(mail, True). The tests change mail.To on the open item and
''' click ToggleButton1 again, so the same ribbon runs its lookup once more. Log rows are read back
''' with Query to check their user, subject, date and text.
''' </summary>
<Collection("AddIn")>
Public Class Ribbon2Tests
    Inherits WindowTests

    Public Sub New(ByVal fixture As AddInFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub FindRecipientShowsFirstRecipientOrNotFound()
        AddContact("ben@compose.example", 2)
        ' With two recipients only the first is looked up, and that one is on file.
        Dim mail As New MailItem With {.To = "ben@compose.example; other@compose.example"}
        Dim ribbon As Ribbon2 = Open(mail, True).Ribbons.OfType(Of Ribbon2)().Single()
        ribbon.ToggleButton1.PerformClick()
        Assert.Equal({"Name: Ann Lee", "Type: Candidate", "Status: Active"}, ribbon.Gallery2.Items.Select(Function(i) i.Label))
        Assert.True(ribbon.Button5.Enabled)
        ' Changing To and finding again replaces the gallery with Not Found.
        mail.To = "nobody@compose.example"
        ribbon.ToggleButton1.PerformClick()
        Assert.Equal("Not Found", ribbon.Gallery2.Label)
    End Sub

    <Fact>
    Public Sub ContentToLogSavesSentTextUntilRecipientIsUnknown()
        Dim contactId As String = AddContact("sent@compose.example", 1)
        Dim mail As New MailItem With {.To = "sent@compose.example", .Subject = "Interview", .Body = "See you on Monday"}
        Using dialogs As New Dialogs()
            Dim window = Open(mail, True)
            Dim ribbon As Ribbon2 = window.Ribbons.OfType(Of Ribbon2)().Single()
            ' Worked example: in 'See you on Monday', the text from index 11 for 6 characters is
            ' 'Monday', and that is the only body text the log keeps.
            window.Body.Select(11, 6)
            dialogs.Answer(Of GetUser)(Sub(f)
                                           ' No Users row holds this name, so the log's ShortUser
                                           ' falls back to 'Outlook'.
                                           f.TextBox1.Text = "Nobody Known"
                                           f.Button1.PerformClick()
                                       End Sub)
            ribbon.Button5.PerformClick()
            ribbon.CheckBox3.PerformClick()
            Assert.False(ribbon.CheckBox2.Checked)
            ' The recipient becomes unknown, so the next log is refused and only one LogItems row
            ' exists.
            mail.To = "nobody@compose.example"
            ribbon.ToggleButton1.PerformClick()
            ribbon.Button5.PerformClick()
            Assert.Equal({"Log created of selected email text", "You cannot save a log unless the recipient is in the database"}, dialogs.Messages)
        End Using
        Dim log As DataRow = Query("Select LogItemId, ShortUser, Subject, LogDate From LogItems Where ItemId = '" & contactId & "'").Rows.Cast(Of DataRow)().Single()
        Assert.Equal({"Outlook", "Email sent: Interview"}, {log(1), log(2)})
        ' The log date is the moment of saving and is checked to fall within the last minute.
        Assert.InRange(CDate(log(3)), Date.Now.AddMinutes(-1), Date.Now)
        Dim text = Query("Select LogText From LogData d Join LogDataIndex i On i.LogDataId = d.LogDataId Where i.LogItemId = '" & log(0).ToString() & "'")
        Assert.Equal("Email sent to sent@compose.example" & Environment.NewLine & Environment.NewLine & "Monday", text.Rows(0)(0))
    End Sub
End Class
