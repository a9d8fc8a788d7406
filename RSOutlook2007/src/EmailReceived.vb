' Records an incoming Outlook mail against a contact, but only when the sender's address matches a
' row in Contacts. NewEmail drives the flow. FindContact and LookupContact fill the contact
' fields. A schema-only copy of the add-in's DataSet then receives a LogItems row for the body
' text and Attachments rows for uploaded files, and each batch goes to DataSave.SaveData. The body
' is stored as a file, as one LogData row, or as chunked LogData rows joined through LogDataIndex,
' depending on which columns the LogItems table has. Attachments are staged in the temp folder and
' sent to the file service under a month folder. The fields carry state between these calls, so
' FindContact must run before the logging and attachment steps.
Imports System
Imports System.IO
Imports office = Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Threading
Imports Microsoft.Office.Tools.Outlook
Imports System.Collections.Generic
Imports System.Text
Imports System.Data
Imports System.Data.SqlDbType
Imports System.Data.SqlClient

Public Class EmailReceived
    Private activeInspector As Outlook.Inspector
    Private EmailAddress As String
    Private SenderName As String
    Private contactRef As String
    Private contactName As String
    ''' <summary>
    ''' Holds the Descriptor column of the matched contact, which SaveAttachments uses as the
    ''' AttachmentType for rtf, doc, docx and txt files.
    ''' </summary>
    Private contactDescriptor As Integer
    Private contactStatus As String
    Private dsData As DataSet
    Private wordEditor As Object
    ''' <summary>
    ''' Whole match, ignoring case, on either address column. {0} is filled twice with the sender
    ''' address, with single quotes doubled and LIKE's wildcards escaped before it is inserted.
    ''' </summary>
    Private lookup As String = "Select ContactId, DisplayName, Descriptor, ContactStatus From Contacts " _
    & "Where EMail LIKE '{0}' ESCAPE '\' OR Email2 Like '{0}' ESCAPE '\'"
    ''' <summary>
    ''' Set once when the object is created, as a two-digit month followed by a four-digit year. Log
    ''' files and attachments on the server are both filed under this folder.
    ''' </summary>
    Private monthFolder As String = Date.Today.ToString("MMyyyy")

    ''' <summary>
    ''' Returns without touching the mail when no contact matches the sender. The WordEditor checks
    ''' end the call quietly before anything is written. Later errors are shown in a message box
    ''' rather than raised.
    ''' </summary>
    Public Sub NewEmail(ByRef mailItem As Object)

        If Not FindContact(mailItem) Then Return

        Try
            activeInspector = mailItem.GetInspector

            If activeInspector Is Nothing Then Exit Sub
            wordEditor = activeInspector.WordEditor
            If wordEditor Is Nothing Then Exit Sub

            ' Clone copies the schema only, so the tables start empty for each mail. Each save
            ' accepts its rows, so the next SaveData sees just the rows added after it.
            dsData = Globals.ThisAddIn.dsData.Clone
            Createlog(mailItem)
            SaveAttachments(mailItem)

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one LogItems row per mail, using the plain text of the inspector's editor as the
    ''' body. An empty body stops here with nothing saved. The schema is checked in order: a
    ''' LogDataPath column stores the text as a file, a LogDataId column stores one LogData row
    ''' referenced by the log item, and otherwise the text is chunked into rows linked through
    ''' LogDataIndex.
    ''' </summary>
    Private Sub Createlog(ByRef mailitem As Object)

        Dim logText As String
        Dim dataRow As DataRow
        Dim direct As Boolean = False
        Dim editor As Object
        Dim filePath As String
        Dim seq As Integer
        Dim sb As System.Text.StringBuilder
        Try
            activeInspector = mailitem.GetInspector

            editor = activeInspector.WordEditor
            If editor Is Nothing Then Exit Sub

            logText = editor.Range.Text
            If String.IsNullOrEmpty(logText) Then Exit Sub

            dataRow = dsData.Tables("LogItems").NewRow
            ' Column 0 is the key, reused as the file name and as the LogItemId link for LogData
            ' rows.
            dataRow(0) = GetStringKey()
            dataRow("ItemId") = contactRef
            dataRow("LogDate") = mailitem.ReceivedTime
            ' The prefix is 16 characters, so a 600-character subject becomes the prefix plus its
            ' first 480 characters.
            dataRow("Subject") = "Email received: " & StringLimit(mailitem.Subject, 480)
            dataRow("Type") = 5
            dataRow("ShortUser") = "Outlook"
            dataRow("Icon") = 3
            dataRow("HasLogData") = True
            dataRow("UserId") = ""
            dataRow("Tag") = 0
            dataRow("Highlight") = 0
            dsData.Tables("LogItems").Rows.Add(dataRow)

            If dataRow.Table.Columns.Contains("LogDataPath") Then
                ' Relative path of the form LogData\<month folder>\<key>.txt.
                filePath = "LogData\" & monthFolder & "\" & dataRow(0).ToString & ".txt"
                Globals.ThisAddIn.DataFiles.SaveStringToFile(logText, filePath)
                dataRow("LogDataPath") = filePath
                dataRow.EndEdit()
                Cursor.Current = Cursors.WaitCursor
                Globals.ThisAddIn.DataSave.SaveData(dsData)
                dsData.AcceptChanges()
                ' Returning here skips both LogData branches, while the Finally block still runs.
                Return
            End If

            If dsData.Tables("LogItems").Columns.Contains("LogDataId") Then
                ' In this branch the whole text goes into one LogData row with sequence 0, and
                ' that row's key is stored on the log item. No LogDataIndex row is made because
                ' direct is True.
                direct = True
                'Versions prior to 3
                dataRow("LogDataId") = LogData(dataRow(0), logText, 0, direct)
                dataRow.EndEdit()
            Else
                sb = New System.Text.StringBuilder
                seq = 0
                ' The header naming EmailAddress, plus a blank line, counts toward the first
                ' chunk.
                sb.Append("Email sent to " & EmailAddress & Environment.NewLine & Environment.NewLine & logText)
                ' Splits the text into 3500-character chunks with rising seq numbers. A
                ' 7700-character text gives chunks 0 and 1 of 3500 and chunk 2 of 700. A
                ' 7000-character text gives exactly two chunks: the loop exits at 3500, and the
                ' remainder is written once as seq 1.
                Do While sb.Length > 3500
                    LogData(dataRow(0), sb.ToString.Substring(0, 3500), seq, direct)
                    sb.Remove(0, 3500)
                    seq += 1
                Loop
                If sb.Length > 0 Then LogData(dataRow(0), sb.ToString, seq, direct)
            End If

            Cursor.Current = Cursors.WaitCursor
            Globals.ThisAddIn.DataSave.SaveData(dsData)
            dsData.AcceptChanges()

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            ' Runs on every exit, including the Return after the file save and the early Exit
            ' Subs, so the cursor is always reset.
            If dsData IsNot Nothing Then dsData.Dispose()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds one LogData row holding a key, the text and the sequence. Unless isDirect is set, it
    ''' also adds a LogDataIndex row linking that row to the log item key. Returns the new LogData
    ''' key, or Nothing if any step throws; rows added before the error stay in the tables.
    ''' </summary>
    Private Function LogData(ByVal LogItemKey As String, ByRef dataText As String, ByVal seq As Integer, ByVal isDirect As Boolean) As String

        Dim dataRow As DataRow
        Dim linkRow As DataRow

        Try
            dataRow = dsData.Tables("LogData").NewRow
            dataRow(0) = GetStringKey()
            dataRow(1) = dataText
            dataRow(2) = seq
            dsData.Tables("LogData").Rows.Add(dataRow)

            If Not isDirect Then
                'new version
                linkRow = dsData.Tables("LogDataIndex").NewRow
                linkRow(0) = GetStringKey()
                linkRow("LogItemId") = LogItemKey
                linkRow("LogDataId") = dataRow(0)
                dsData.Tables("LogDataIndex").Rows.Add(linkRow)
            End If
            Return dataRow(0)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Keeps the sender address and name for later steps. Returns False if the sender cannot be
    ''' read as a MailItem, and also when the lookup fails, after showing the error.
    ''' </summary>
    Public Function FindContact(ByRef mailItem As Object) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor

            ' The cast throws for Outlook items that are not MailItems. The Catch then shows
            ' nothing for them, and the function ends without a Return, so it yields False.
            EmailAddress = CType(mailItem, Outlook.MailItem).SenderEmailAddress
            SenderName = CType(mailItem, Outlook.MailItem).SenderName
            Return LookupContact(EmailAddress)
        Catch ex As Exception
            If TypeOf mailItem Is Outlook.MailItem Then MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' When several contacts match, only the first row is used. contactRef is cleared when none
    ''' match, and an empty address matches none.
    ''' </summary>
    Private Function LookupContact(ByVal emailAddr As String) As Boolean

        Dim datatable As DataTable

        If String.IsNullOrEmpty(emailAddr) Then
            contactRef = ""
            Return False
        End If
        datatable = Globals.ThisAddIn.DataServer.SQLQuery(String.Format(lookup, emailAddr.Replace("'", "''").Replace("\", "\\").Replace("%", "\%").Replace("_", "\_").Replace("[", "\[")))
        If datatable.Rows.Count = 0 Then
            contactRef = ""
            datatable.Dispose()
            Return False
        End If

        ' Columns are read by position, in the SELECT order: ContactId, DisplayName, Descriptor,
        ' ContactStatus.
        contactRef = datatable.Rows(0).Item(0).ToString
        contactName = datatable.Rows(0).Item(1).ToString
        contactDescriptor = datatable.Rows(0).Item(2).ToString
        contactStatus = datatable.Rows(0).Item(3).ToString

        datatable.Dispose()
        Return True

    End Function

    ''' <summary>
    ''' Builds a key from six random digits, four random digits, then the year minus 2000 followed
    ''' by the day of year without padding. If RandomNo throws, the current OLE Automation date as
    ''' text is returned instead.
    ''' </summary>
    Public Function GetStringKey() As String
        Try
            Return Globals.ThisAddIn.RandomNo.Next(100000, 999999).ToString & "-" & _
                    Globals.ThisAddIn.RandomNo.Next(1000, 9999).ToString & "-" & _
                    (Now.Year - 2000).ToString & Now.DayOfYear.ToString
        Catch ex As Exception
            Return Now.ToOADate.ToString
        End Try
    End Function

    ''' <summary>
    ''' Null or empty input gives "". A string shorter than limit comes back unchanged; otherwise
    ''' the first limit characters are returned, so a string of exactly limit length is also
    ''' returned whole.
    ''' </summary>
    Private Function StringLimit(ByVal str As String, ByVal limit As Integer) As String

        If String.IsNullOrEmpty(str) Then Return ""
        If str.Length < limit Then Return str
        Return str.Substring(0, limit)

    End Function

    ''' <summary>
    ''' pdf files are filed with type 19, and other extensions are skipped. All rows that SaveFile
    ''' adds are saved in a single SaveData call after the loop.
    ''' </summary>
    Private Sub SaveAttachments(ByRef mailitem As Outlook.MailItem)
        Dim attachments As Outlook.Attachments
        Dim attachment As Outlook.Attachment
        Dim TypeExt As String
        Dim attachmentType As Integer

        attachments = mailitem.Attachments

        If attachments.Count = 0 Then Exit Sub

        Try
            For Each attachment In attachments

                ' The extension is lowered so .PDF and .pdf take the same branch. A name with no
                ' extension gives "" and falls to Case Else.
                TypeExt = Path.GetExtension(attachment.FileName).ToLower
                Select Case TypeExt
                    Case ".rtf"
                        attachmentType = contactDescriptor
                        SaveFile(attachment, attachmentType)
                    Case ".pdf"
                        attachmentType = 19
                        SaveFile(attachment, attachmentType)
                    Case ".doc", ".docx", ".txt"
                        attachmentType = contactDescriptor
                        SaveFile(attachment, attachmentType)
                    Case Else '.jpg, .gif, .xls, psd etc
                        'do nothing
                End Select
            Next

            Globals.ThisAddIn.DataSave.SaveData(dsData)
            dsData.AcceptChanges()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub SaveFile(ByRef item As Outlook.Attachment, ByVal attachmentType As Integer)

        Dim dataRow As DataRow
        Dim filename As String
        Dim LocalFilePath As String
        Dim ServerTargetFile As String
        Dim saved As Boolean

        filename = Path.GetFileName(item.FileName)
        ' The attachment is staged in the temp folder under its own file name. It is removed once
        ' the upload call returns, and only an uploaded file gets an Attachments row.
        LocalFilePath = Path.GetTempPath() & filename
        item.SaveAsFile(LocalFilePath)

        ' For example, report.pdf goes to Vacancies\<month folder>\report.pdf, or to
        ' report-<key>.pdf in the same folder if that name already exists.
        ServerTargetFile = "Vacancies\" & monthFolder & "\" & filename
        ' A name already taken on the server gets a new key, so the earlier file is kept.
        If Globals.ThisAddIn.DataFiles.FileExists(ServerTargetFile) Then ServerTargetFile = "Vacancies\" & monthFolder & "\" & Path.GetFileNameWithoutExtension(filename) & "-" & GetStringKey() & Path.GetExtension(filename)
        saved = SaveToFileServer(LocalFilePath, ServerTargetFile)

        File.Delete(LocalFilePath)
        If Not saved Then Exit Sub

        dataRow = dsData.Tables("Attachments").NewRow
        dataRow(0) = GetStringKey()
        ' Id links the attachment to the matched contact. Ref keeps the full relative path, and
        ' Folder and Filename hold its two parts.
        dataRow("Id") = contactRef
        dataRow("Type") = 0
        dataRow("AttachmentType") = attachmentType
        dataRow("Ref") = ServerTargetFile
        dataRow("Folder") = Path.GetDirectoryName(ServerTargetFile)
        dataRow("Filename") = Path.GetFileName(ServerTargetFile)
        dataRow("DateAttached") = Date.Today
        dsData.Tables("Attachments").Rows.Add(dataRow)

    End Sub

    ''' <summary>
    ''' Waits for the source file by checking every 500 ms, and returns False after the tenth failed
    ''' check, about five seconds. Each error path shows a message and returns False. Otherwise the
    ''' result is whatever DataFiles.SaveFile returns.
    ''' </summary>
    Public Function SaveToFileServer(ByVal SourceFile As String, ByVal TargetFile As String) As Boolean
        Dim retry As Integer

        Do While Not File.Exists(SourceFile)
            Thread.Sleep(500)
            retry += 1
            If retry = 10 Then Return False
        Loop

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim bytData As Byte() = ToByteArray(SourceFile)
            Return Globals.ThisAddIn.DataFiles.SaveFile(TargetFile, bytData)
        Catch exNet As System.Net.Sockets.SocketException
            MessageBox.Show("RS File Service not available", "Recruit Studio")
            Return False
        Catch exIO As System.IO.IOException
            MessageBox.Show("File may be in use by another program", "Recruit Studio")
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Reads the whole file into memory in one call. A read error gives Nothing, but a failure to
    ''' open the file throws, which reaches SaveToFileServer's handlers.
    ''' </summary>
    Public Function ToByteArray(ByVal FileName As String) As Byte()

        Dim fileStream As FileStream = New FileStream(FileName, FileMode.Open)
        Dim fileReader As BinaryReader = New BinaryReader(fileStream)
        Dim bytes As Byte()

        Try
            bytes = fileReader.ReadBytes(fileStream.Length)
        Catch
            bytes = Nothing
        End Try
        fileReader.Close()
        fileStream.Close()
        Return bytes

    End Function

End Class
