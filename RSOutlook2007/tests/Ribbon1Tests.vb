''' <summary>
''' Drives the read-window ribbon, Ribbon1, against the shared add-in fixture, with one scenario per
''' test: finding the sender, creating a contact, filing attachments, logging mail text and the
''' auto-process setting. Each test builds a received mail with Mail, opens it through Read and
''' clicks ribbon controls with PerformClick. It registers the answer for a modal form with
''' Dialogs.Answer before the click that opens that form. Results are checked in the gallery and
''' button states, in the messages that Dialogs collected, and in rows read back with Query. Tests
''' in the AddIn collection share one fixture and do not run in parallel, so each test uses its own
''' mail addresses.
''' </summary>
<Collection("AddIn")>
Public Class Ribbon1Tests
    Inherits WindowTests

    Public Sub New(ByVal fixture As AddInFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>
    ''' Opens the mail in a window through the base class and returns that window's single Ribbon1.
    ''' Single throws if the window holds no Ribbon1 or more than one.
    ''' </summary>
    Private Function Read(ByVal mail As MailItem) As Ribbon1
        Return Open(mail).Ribbons.OfType(Of Ribbon1)().Single()
    End Function

    ''' <summary>
    ''' Returns the gallery item labels in display order, so an assertion can compare the whole
    ''' gallery at once.
    ''' </summary>
    Private Shared Function Items(ByVal ribbon As Ribbon1) As String()
        Return ribbon.Gallery1.Items.Select(Function(i) i.Label).ToArray()
    End Function

    <Fact>
    Public Sub FindSenderShowsKnownContactOrNotFound()
        ' The address is stored in the Email2 column and contains an apostrophe, so this lookup
        ' must search the second address column and handle the quote in the address.
        AddContact("o'hara@find.example", 1, "Email2")
        Dim known As Ribbon1 = Read(Mail("Pat O'Hara", "o'hara@find.example", "Hi", "Body"))
        known.ToggleButton1.PerformClick()
        Assert.Equal({"Name: Ann Lee", "Type: Client", "Status: Active"}, Items(known))
        ' After a match the toggle stays pressed and Button5 is usable, while Button2 stays
        ' disabled because the contact is already on file.
        Assert.True(known.ToggleButton1.Checked And known.Button5.Enabled)
        Assert.False(known.Button2.Enabled)

        AddContact("sam@find.example.org", 1)
        Dim unknown As Ribbon1 = Read(Mail("Sam Gray", "sam@find.example", "Hi", "Body"))
        unknown.ToggleButton1.PerformClick()
        Assert.Equal("Not Found", unknown.Gallery1.Label)
        ' A miss enables both contact-creation buttons and leaves the toggle unpressed with
        ' Button5 off.
        Assert.True(unknown.Button2.Enabled And unknown.Button3.Enabled)
        Assert.False(unknown.ToggleButton1.Checked Or unknown.Button5.Enabled)
        ' An empty sender address must also end in Not Found rather than match some row.
        Dim noAddress As Ribbon1 = Read(Mail("No One", "", "Hi", "Body"))
        noAddress.ToggleButton1.PerformClick()
        Assert.Equal("Not Found", noAddress.Gallery1.Label)
    End Sub

    <Fact>
    Public Sub NewCandidateSavesOnOkAndNothingOnCancel()
        ' Seeds one Sectors row, so index 0 in the NewContact combo box selects SectorId 7, which
        ' is checked below.
        Seed("Sectors", 7, "Engineering")
        Using dialogs As New Dialogs()
            Dim ribbon As Ribbon1 = Read(Mail("Mary Jones", "mary@new.example", "Hi", "Body"))
            ribbon.ToggleButton1.PerformClick()
            ' The form opens with the sender name split into 'Mary' and 'Jones'. Choosing the
            ' first sector and pressing Button1 confirms the form.
            dialogs.Answer(Of NewContact)(Sub(f)
                                              Assert.Equal("Mary", f.TextBox1.Text)
                                              Assert.Equal("Jones", f.TextBox2.Text)
                                              f.ComboBox1.SelectedIndex = 0
                                              f.Button1.PerformClick()
                                          End Sub)
            ribbon.Button2.PerformClick()
            Dim contact As DataRow = Query("Select * From Contacts Where Email = 'mary@new.example'").Rows(0)
            ' Button2 saves the contact with Descriptor 2 and the chosen sector and adds one
            ' Candidates row. The gallery then shows the new contact as a candidate.
            Assert.Equal({"Mary Jones", "2", "7"}, {contact("DisplayName"), contact("Descriptor"), contact("SectorId")}.Select(Function(v) v.ToString()))
            Assert.Equal(1, Query("Select * From Candidates Where ContactId = '" & contact("ContactId").ToString() & "'").Rows.Count)
            Assert.Equal({"Name: Mary Jones", "Type: Candidate"}, Items(ribbon))
            Assert.False(ribbon.Button2.Enabled Or ribbon.Button3.Enabled)

            ' A fresh controller: NewContact before any FindContact is expected to give the
            ' 'Please click Find Sender' message, and NewContact after FindContact is expected to
            ' give the 'already in the database' message.
            Dim controller As New RSControl()
            controller.NewContact(1)
            controller.FindContact()
            controller.NewContact(1)

            ribbon = Read(Mail("Tom Hill", "tom@new.example", "Hi", "Body"))
            ribbon.ToggleButton1.PerformClick()
            ' Cancel on the form, Button2, must save nothing and add no message; the three-entry
            ' message list below confirms both.
            dialogs.Answer(Of NewContact)(Sub(f) f.Button2.PerformClick())
            ribbon.Button3.PerformClick()
            Assert.Equal(0, Query("Select * From Contacts Where Email = 'tom@new.example'").Rows.Count)
            Assert.Equal({"Mary Jones added to RS database", "Please click 'Find Sender' to check if already in database",
                          "The sender is already in the database"}, dialogs.Messages)

            ' Confirming without choosing a sector still saves. Button3 files Tom, who then shows
            ' as a client with an empty status.
            dialogs.Answer(Of NewContact)(Sub(f) f.Button1.PerformClick())
            ribbon.Button3.PerformClick()
            ribbon.ToggleButton1.PerformClick()
            Assert.Equal({"Name: Tom Hill", "Type: Client", "Status: "}, Items(ribbon))
        End Using
    End Sub

    <Fact>
    Public Sub AddToDatabaseFilesTickedAttachments()
        Dim contactId As String = AddContact("files@add.example", 1)
        Using dialogs As New Dialogs()
            ' Mail writes each attachment file with its own name as its content, and the content
            ' check on the letter below relies on that.
            Dim ribbon As Ribbon1 = Read(Mail("Ann Lee", "files@add.example", "CV", "Body", "add-cv.pdf", "add-letter.doc", "add-photo.jpg"))
            ribbon.ToggleButton1.PerformClick()
            ' Row 0, the CV, is ticked for both CVDatabase and Attachments. Row 1, the letter, is
            ' ticked for Attachments only. The photo in row 2 is left unticked.
            dialogs.Answer(Of ShowAttachments)(Sub(f)
                                                   Dim table = CType(f.DataGridView1.DataSource, DataTable)
                                                   table.Rows(0)("CVDatabase") = True
                                                   table.Rows(0)("Attachments") = True
                                                   table.Rows(1)("Attachments") = True
                                                   f.Button1.PerformClick()
                                               End Sub)
            ribbon.Button4.PerformClick()
            Assert.Equal({"Files saved to RS database"}, dialogs.Messages)
        End Using
        ' Descending AttachmentType puts the CV's row first, with type 19 under CVDatabase and
        ' then type 1 under Vacancies. Both paths sit in the current MMyyyy folder, and the
        ' unticked photo must produce no row.
        Dim rows = Query("Select AttachmentType, Ref, Filename From Attachments Where Id = '" & contactId & "' Order By AttachmentType Desc").Rows
        Assert.Equal({"19", "CVDatabase\" & Month & "\add-cv.pdf", "add-cv.pdf", "1", "Vacancies\" & Month & "\add-letter.doc", "add-letter.doc"},
                     rows.Cast(Of DataRow)().SelectMany(Function(r) r.ItemArray).Select(Function(v) v.ToString()))
        Assert.Equal("add-letter.doc", Globals.ThisAddIn.DataFiles.GetFileAsString("Vacancies\" & Month & "\add-letter.doc"))
        Assert.True(Globals.ThisAddIn.DataFiles.FileExists("CVDatabase\" & Month & "\add-cv.pdf"))
        ' The letter is ticked only for Attachments, so it must not also be copied into the CV
        ' folder.
        Assert.False(Globals.ThisAddIn.DataFiles.FileExists("CVDatabase\" & Month & "\add-letter.doc"))
    End Sub

    <Fact>
    Public Sub AddToDatabaseForUnknownSenderOnlyFilesCVsAndSkipsMailWithoutAttachments()
        Using dialogs As New Dialogs()
            Dim ribbon As Ribbon1 = Read(Mail("Sam Gray", "sam@add.example", "CV", "Body", "unknown-cv.pdf"))
            ribbon.ToggleButton1.PerformClick()
            dialogs.Answer(Of ShowAttachments)(Sub(f)
                                                   Dim table = CType(f.DataGridView1.DataSource, DataTable)
                                                   ' With no contact to file against, the Attachments
                                                   ' column is read-only and only the CVDatabase tick
                                                   ' can be set.
                                                   Assert.True(table.Columns("Attachments").ReadOnly)
                                                   table.Rows(0)("CVDatabase") = True
                                                   f.Button1.PerformClick()
                                               End Sub)
            ' Plants a different file under the same CV name, so the upload has to avoid
            ' overwriting it.
            Globals.ThisAddIn.DataFiles.SaveStringToFile("earlier CV", "CVDatabase\" & Month & "\unknown-cv.pdf")
            ribbon.Button4.PerformClick()
            Assert.Equal("earlier CV", Globals.ThisAddIn.DataFiles.GetFileAsString("CVDatabase\" & Month & "\unknown-cv.pdf"))
            ' The planted content survives and a second unknown-cv*.pdf appears beside it, which
            ' shows the new CV was stored under another name.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(fixture.DataFolder, "CVDatabase", Month), "unknown-cv*.pdf").Length)
            ' A mail with no attachments adds no message, so the list still holds only the first
            ' save's text.
            Read(Mail("Sam Gray", "sam@add.example", "No files", "Body")).Button4.PerformClick()
            Assert.Equal({"Files saved to RS database"}, dialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AddToDatabaseFilesNothingWhenTheUploadFails()
        Dim contactId As String = AddContact("blocked@add.example", 1)
        ' A directory named blocked.pdf occupies the target path, so writing the CV file there
        ' fails.
        Directory.CreateDirectory(Path.Combine(fixture.DataFolder, "CVDatabase", Month, "blocked.pdf"))
        Using dialogs As New Dialogs()
            Dim ribbon As Ribbon1 = Read(Mail("Ann Lee", "blocked@add.example", "CV", "Body", "blocked.pdf"))
            ribbon.ToggleButton1.PerformClick()
            dialogs.Answer(Of ShowAttachments)(Sub(f)
                                                   Dim table = CType(f.DataGridView1.DataSource, DataTable)
                                                   table.Rows(0)("CVDatabase") = True
                                                   table.Rows(0)("Attachments") = True
                                                   f.Button1.PerformClick()
                                               End Sub)
            ribbon.Button4.PerformClick()
            ' Exactly one message is expected, and it must not be the success text.
            Assert.NotEqual("Files saved to RS database", Assert.Single(dialogs.Messages))
        End Using
        ' No Attachments row may be written when the file copy fails.
        Assert.Equal(0, Query("Select * From Attachments Where Id = '" & contactId & "'").Rows.Count)
    End Sub

    <Fact>
    Public Sub ContentToLogSavesAllTextOrSelectionInLogData()
        ' GetUser resolves the typed full name to this row's short name JB, which the log stores
        ' in ShortUser.
        Seed("Users", "JB", "Jane Brown")
        Dim contactId As String = AddContact("log@read.example", 2)
        ' A body of 8000 characters forces the log text to be split across several LogData rows.
        Dim body As String = New String("x"c, 8000)
        Using dialogs As New Dialogs()
            Dim window = Open(Mail("Ann Lee", "log@read.example", "Long", body))
            Dim ribbon As Ribbon1 = window.Ribbons.OfType(Of Ribbon1)().Single()
            ' CheckBox3 and CheckBox2 exclude each other, so clicking one clears the other.
            ribbon.CheckBox3.PerformClick()
            Assert.False(ribbon.CheckBox2.Checked)
            dialogs.Answer(Of GetUser)(Sub(f)
                                           f.TextBox1.Text = "Jane Brown"
                                           f.Button1.PerformClick()
                                       End Sub)
            ' The first log is taken with CheckBox3 on and holds the whole body.
            ribbon.Button5.PerformClick()
            ribbon.CheckBox2.PerformClick()
            Assert.False(ribbon.CheckBox3.Checked)
            ' Selects the first five characters. The second log is taken with CheckBox2 on and
            ' holds only this selection.
            window.Body.Select(0, 5)
            ribbon.Button5.PerformClick()
            Assert.Equal(2, dialogs.Messages.Count)
        End Using
        Dim logs = Query("Select LogItemId, LogDate, ShortUser, Subject From LogItems Where ItemId = '" & contactId & "'").Rows
        Assert.Equal(2, logs.Count)
        ' LogDate equals the ReceivedTime that Mail sets, and the subject gains the 'Email
        ' received: ' prefix. Skip(1) drops LogItemId.
        Assert.Equal({New Date(2026, 12, 2, 9, 30, 0), "JB", "Email received: Long"}, logs(0).ItemArray.Skip(1))
        Dim prefix As String = "Email received from log@read.example" & Environment.NewLine & Environment.NewLine
        ' For each log item, collects its text pieces joined through LogDataIndex in Seq order.
        Dim texts = logs.Cast(Of DataRow)().Select(Function(log) Query("Select LogText From LogData d Join LogDataIndex i On i.LogDataId = d.LogDataId " &
                                                                     "Where i.LogItemId = '" & log(0).ToString() & "' Order By Seq").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
        ' Worked example: the text is the prefix plus 8000 characters. Two 3500-character pieces
        ' take 7000 of them, which leaves prefix.Length + 1000 for the last piece.
        Assert.Equal({3500, 3500, prefix.Length + 1000}, texts(0).Select(Function(t) t.Length))
        ' Joined in Seq order, the pieces give back the prefix and the body unchanged.
        Assert.Equal(prefix & body, String.Concat(texts(0)))
        Assert.Equal({prefix & "xxxxx"}, texts(1))
    End Sub

    <Fact>
    Public Sub ContentToLogNeedsSelectionAndKnownSender()
        Dim contactId As String = AddContact("guard@read.example", 2)
        Using dialogs As New Dialogs()
            ' GetUser is answered with Cancel in case it opens; neither click below may save a
            ' log.
            dialogs.Answer(Of GetUser)(Sub(f) f.Button2.PerformClick())
            ' With nothing selected, logging for the known sender is refused with the selection
            ' message.
            Read(Mail("Ann Lee", "guard@read.example", "Hi", "Body")).Button5.PerformClick()
            Dim unknown As Ribbon1 = Read(Mail("Sam Gray", "sam@read.example", "Hi", "Body"))
            unknown.ToggleButton1.PerformClick()
            ' After a failed find, logging is refused because the sender is not on file.
            unknown.Button5.PerformClick()
            Assert.Equal({"Please make a selection from the email content", "You cannot save a log unless the sender is in the database"}, dialogs.Messages)
        End Using
        Assert.Equal(0, Query("Select * From LogItems Where ItemId = '" & contactId & "'").Rows.Count)
    End Sub

    <Fact>
    Public Sub AutoProcessInboxIsSavedAndShownOnNextWindow()
        ' Starts from a known value, so the click must turn the setting on.
        Global.RSOutlook2007.My.Settings.ProcessInbox = False
        Read(Mail("Ann Lee", "auto@read.example", "Hi", "Body")).CheckBox1.PerformClick()
        ' Reload replaces the in-memory settings with the saved ones, which proves the click
        ' persisted the value. PointAt then applies the fixture's port again.
        Global.RSOutlook2007.My.Settings.Reload()
        AddInFixture.PointAt(fixture.Port)
        Assert.True(Global.RSOutlook2007.My.Settings.ProcessInbox)
        ' A new window reads the saved value into CheckBox1.
        Dim ribbon As Ribbon1 = Read(Mail("Ann Lee", "auto@read.example", "Hi", "Body"))
        Assert.True(ribbon.CheckBox1.Checked)
        ' Clicking again turns the setting back off for later tests.
        ribbon.CheckBox1.PerformClick()
    End Sub
End Class
