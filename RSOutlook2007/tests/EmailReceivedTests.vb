<Collection("AddIn")>
Public Class EmailReceivedTests
    Private ReadOnly fixture As AddInFixture

    Public Sub New(ByVal fixture As AddInFixture)
        Me.fixture = fixture
    End Sub

    ''' <summary>
    ''' Delivers the mails as new mail to a freshly started add-in, with Auto process Inbox on or off,
    ''' and returns the texts of the dialogs that opened.
    ''' </summary>
    Private Function Deliver(ByVal processInbox As Boolean, ByVal ParamArray mails As MailItem()) As List(Of String)
        ' The add-in reads this on each NewMail, so it applies to the deliveries below.
        Global.RSOutlook2007.My.Settings.ProcessInbox = processInbox
        Dim host = AddInFixture.StartAddIn(fixture.Port)
        Using dialogs As New Dialogs()
            For Each item As MailItem In mails
                host.Application.Deliver(item)
            Next
            ' Reset inside the Using so later tests start with it off.
            Global.RSOutlook2007.My.Settings.ProcessInbox = False
            ' The new host's Startup replaced Globals.ThisAddIn, so it is pointed back at the
            ' fixture's add-in.
            Globals.ThisAddIn = CType(fixture.Host.AddIn, ThisAddIn)
            Return dialogs.Messages
        End Using
    End Function

    Private Shared Function Attachments(ByVal contactId As String) As String()
        ' Each row becomes "Ref AttachmentType", sorted by Ref.
        Return Query("Select Ref, AttachmentType From Attachments Where Id = '" & contactId & "' Order By Ref").Rows.Cast(Of DataRow)().
            Select(Function(r) r(0).ToString() & " " & r(1).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub NewMailFromKnownContactIsLoggedAndItsDocumentsFiled()
        Dim contactId As String = AddContact("inbox@new.example", 2)
        ' In the second mail, in-cv.PDF finds its name taken, so it is stored with a key suffix;
        ' both PDFs get type 19, the docx and txt the descriptor 2, and the jpg is never filed.
        Assert.Empty(Deliver(True, Mail("Ann Lee", "inbox@new.example", "First", "Hello there", "in-cv.PDF", "in-letter.Docx", "in-photo.jpg"),
                             Mail("Ann Lee", "inbox@new.example", "Second", "Again", "in-notes.txt", "in-cv.PDF")))
        Dim logs = Query("Select Subject, ShortUser, LogDate, LogDataPath From LogItems Where ItemId = '" & contactId & "' Order By Subject").Rows
        ' Only the first three columns are compared; LogDate is the mail's received time.
        Assert.Equal({"Email received: First", "Outlook", New Date(2026, 12, 2, 9, 30, 0)}, logs(0).ItemArray.Take(3))
        Assert.Equal("Email received: Second", logs(1)(0))
        ' The body went to a text file named after the log key, and reads back unprefixed.
        Assert.Matches("^LogData\\" & Month & "\\[0-9-]+\.txt$", logs(0)(3).ToString())
        Assert.Equal("Hello there", Globals.ThisAddIn.DataFiles.GetFileAsString(logs(0)(3).ToString()))
        Dim refs As String() = Attachments(contactId)
        Assert.Matches("^Vacancies\\" & Month & "\\in-cv-[0-9-]+\.PDF 19$", refs(0))
        Assert.True(Globals.ThisAddIn.DataFiles.FileExists(refs(0).Split(" "c)(0)))
        Assert.Equal({"Vacancies\" & Month & "\in-cv.PDF 19", "Vacancies\" & Month & "\in-letter.Docx 2", "Vacancies\" & Month & "\in-notes.txt 2"}, refs.Skip(1))
        Assert.False(Globals.ThisAddIn.DataFiles.FileExists("Vacancies\" & Month & "\in-photo.jpg"))
    End Sub

    <Fact>
    Public Sub EmptyBodyStillFilesUnknownSenderAndUntickedBoxWriteNothing()
        Dim contactId As String = AddContact("empty@new.example", 1)
        AddContact("sam@new.example.org", 1)
        Assert.Empty(Deliver(True, Mail("Ann Lee", "empty@new.example", "Files only", "", "empty-cv.rtf"), Mail("Sam Gray", "sam@new.example", "Hi", "Body", "stranger.pdf"),
                             Mail("No One", "", "No address", "Body", "no-address.pdf")))
        ' With the setting off, NewMail does nothing, so unticked.pdf is never uploaded.
        Assert.Empty(Deliver(False, Mail("Ann Lee", "empty@new.example", "Unticked", "Body", "unticked.pdf")))
        Assert.Equal({"Vacancies\" & Month & "\empty-cv.rtf 1"}, Attachments(contactId))
        Assert.Equal(0, Query("Select * From LogItems Where ItemId = '" & contactId & "'").Rows.Count)
        Assert.False(Globals.ThisAddIn.DataFiles.FileExists("Vacancies\" & Month & "\stranger.pdf"))
        Assert.False(Globals.ThisAddIn.DataFiles.FileExists("Vacancies\" & Month & "\unticked.pdf"))
        Assert.False(Globals.ThisAddIn.DataFiles.FileExists("Vacancies\" & Month & "\no-address.pdf"))
    End Sub

    <Fact>
    Public Sub FailedLookupIsShownAndFailedUploadFilesNothing()
        ' Reading this contact is expected to fail in LookupContact, which FindContact shows in a
        ' message box before returning False.
        Seed("Contacts", "no-descriptor", Nothing, Nothing, Nothing, Nothing, "No Kind", "kind@new.example")
        Dim contactId As String = AddContact("blocked@new.example", 2)
        ' A folder occupying the upload's target name makes the upload fail, so SaveToFileServer
        ' shows a message and no Attachments row is added.
        Directory.CreateDirectory(Path.Combine(fixture.DataFolder, "Vacancies", Month, "blocked.pdf"))
        ' Two messages are expected: one from the failed lookup and one from the failed upload.
        Assert.Equal(2, Deliver(True, Mail("No Kind", "kind@new.example", "Hi", "Body"), Mail("Ann Lee", "blocked@new.example", "Blocked", "", "blocked.pdf")).Count)
        Assert.Empty(Attachments(contactId))
    End Sub
End Class
