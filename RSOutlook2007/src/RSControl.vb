Imports Microsoft.Office.Interop


Public Class RSControl
    Public RSModel As RSModel
    Private activeInspector As Outlook.Inspector
    Private dtAttachments As DataTable
    Private monthFolder As String = Date.Today.ToString("MMyyyy")

    Public Event ContactAdded(ByVal Id As String)

    ''' <summary>
    ''' Fills this control's own RSModel copy of the data set with the Sectors and Users lookup
    ''' tables from the server; when the add-in is not connected the model is still created, but
    ''' those tables stay empty. AcceptChanges after each Merge leaves the loaded rows marked
    ''' Unchanged rather than Added.
    ''' </summary>
    Public Sub New()
        RSModel = New RSModel()
        If Not Globals.ThisAddIn.connected Then Return
        RSModel.dsData.Tables("Sectors").Merge(Globals.ThisAddIn.DataServer.SQLQuery("Select * From Sectors"))
        RSModel.dsData.Tables("Sectors").AcceptChanges()

        RSModel.dsData.Tables("Users").Merge(Globals.ThisAddIn.DataServer.SQLQuery("Select * From Users"))
        RSModel.dsData.Tables("Users").AcceptChanges()
    End Sub

    ''' <summary>
    ''' Drops the references to the model and the inspector, so any later call that reaches RSModel
    ''' will throw until a new RSControl is made.
    ''' </summary>
    Public Sub CloseDown()
        RSModel = Nothing
        activeInspector = Nothing
    End Sub

    Private Sub GetUsername()
        ' Called from ContentToLog when ShortUsername is blank; the form gets the shared RSModel.
        Dim ofrm As GetUser = New GetUser(RSModel)
        ofrm.ShowDialog()
        ofrm.Dispose()
    End Sub

    ''' <summary>
    ''' Cancel leaves the stored settings untouched. Otherwise the connection, channel and protocol
    ''' from the dialog are written and saved, but they only take effect after Outlook is restarted.
    ''' </summary>
    Public Sub Connect()
        Dim ofrm As Credentials = New Credentials()
        Dim dr As DialogResult = ofrm.ShowDialog()
        If dr = DialogResult.Cancel Then
            ofrm.Dispose()
            Exit Sub
        End If
        My.Settings.Connection = ofrm.Connection
        My.Settings.ChannelNo = ofrm.Channel
        My.Settings.Protocol = ofrm.Protocol
        ofrm.Dispose()

        My.Settings.Save()

        MessageBox.Show("You must close and re-open Outlook for the change to take effect", "Recruit Studio")
    End Sub

    ''' <summary>
    ''' Place selected or whole email text into logData table
    ''' </summary>
    ''' <param name="receivedEmail">True if processing received email</param>
    Public Sub ContentToLog(ByVal selected As Boolean, ByVal receivedEmail As Boolean)
        Dim edrLog As DataRow
        Dim logText As String
        Dim wordDoc As Object

        ' ContactId must already be set by FindContact, FindRecipient or NewContact; the flag only
        ' picks which prompt to show.
        If String.IsNullOrEmpty(RSModel.ContactId) Then
            If receivedEmail Then
                MessageBox.Show("Sender not in database, or click Find Sender to locate", "Recruit Studio")
            Else
                MessageBox.Show("Recipient not in database, or click Find Recipient to locate", "Recruit Studio")
            End If
            Return
        End If

        If RSModel.ShortUsername = "" Then GetUsername()
        Dim isDirect As Boolean
        Try
            activeInspector = Globals.ThisAddIn.Application.ActiveInspector
            ' WordEditor exposes the open mail's body as a Word document, reached late-bound
            ' through Object.
            wordDoc = activeInspector.WordEditor     'pointer
            If wordDoc Is Nothing Then
                Exit Sub
            End If
            If selected Then
                If wordDoc.Application.Selection.Type <> 2 Then  'wdSelectionNormal
                    MessageBox.Show("Please make a selection from the email content", "Recruit Studio")
                    Exit Sub
                End If
                logText = wordDoc.Application.Selection.Text
            Else
                logText = wordDoc.Range.Text
            End If

            ' isDirect picks between two storage layouts, decided by whether LogItems has a
            ' LogDataId column.
            isDirect = False

            edrLog = RSModel.dsData.Tables("LogItems").NewRow()

            edrLog(0) = GetStringKey()
            edrLog("ItemId") = RSModel.ContactId

            If receivedEmail Then
                edrLog("LogDate") = CType(activeInspector.CurrentItem, Outlook.MailItem).ReceivedTime
                ' Subjects are cut to 480 characters before the prefix is added; for example, a
                ' 500-character subject keeps its first 480.
                edrLog("Subject") = "Email received: " + StringLimit(CType(activeInspector.CurrentItem, Outlook.MailItem).Subject, 480)
            Else
                edrLog("LogDate") = Date.Now
                edrLog("Subject") = "Email sent: " + StringLimit(CType(activeInspector.CurrentItem, Outlook.MailItem).Subject, 480)
            End If

            ' Fixed codes for type, icon, tag and highlight mark every row made here as an email
            ' log.
            edrLog("Type") = 5
            edrLog("ShortUser") = RSModel.ShortUsername
            edrLog("Icon") = 3
            edrLog("HasLogData") = True
            edrLog("UserId") = ""
            edrLog("Tag") = 0
            edrLog("Highlight") = 0

            RSModel.dsData.Tables("LogItems").Rows.Add(edrLog)

            Dim sb As System.Text.StringBuilder
            ' Direct layout: the raw text, without the sender or recipient header, goes into a
            ' single LogData row, and that row's key is written back into the log item.
            If RSModel.dsData.Tables("LogItems").Columns.Contains("LogDataId") Then
                isDirect = True
                edrLog("LogDataId") = LogData(CStr(edrLog(0)), logText, 0, isDirect)
                edrLog.EndEdit()
            Else
                ' Index layout: a header naming the address is prepended, then the text is cut
                ' into 3500-character pieces. For example, 8000 characters are stored as 3500,
                ' 3500 and 1000 with seq 0, 1 and 2, each linked through its own LogDataIndex row.
                sb = New System.Text.StringBuilder()
                Dim seq As Integer = 0
                If receivedEmail Then
                    sb.Append("Email received from " & RSModel.EmailAddress & _
                    Environment.NewLine & Environment.NewLine & logText)
                Else
                    sb.Append("Email sent to " & RSModel.EmailAddress & _
                    Environment.NewLine & Environment.NewLine & logText)
                End If
                While sb.Length > 3500
                    LogData(CStr(edrLog(0)), sb.ToString.Substring(0, 3500), seq, isDirect)
                    sb.Remove(0, 3500)
                    seq += 1
                End While
                If sb.Length > 0 Then
                    LogData(CStr(edrLog(0)), sb.ToString, seq, isDirect)
                End If
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Everything added above is sent in one SaveData call. AcceptChanges then marks those
            ' rows Unchanged so they are not seen as new rows in later calls.
            Globals.ThisAddIn.DataSave.SaveData(RSModel.dsData)
            RSModel.dsData.AcceptChanges()

            MessageBox.Show("Log created of selected email text", "Recruit Studio")
        Catch ex As Exception
            ' Any failure, including a missing inspector or a current item that is not a MailItem,
            ' is reported in a message box, and the rows already added remain in the data set.
            MessageBox.Show(ex.ToString())
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub ' ContentToLog

    ''' <summary>
    ''' Adds one LogData row (key, text, sequence) and, in the index layout, a LogDataIndex row that
    ''' joins it to the log item. It returns the new LogData key, or Nothing if any step throws.
    ''' </summary>
    Private Function LogData(ByVal LogItemKey As String, ByRef dataText As String, ByVal seq As Integer, ByVal isDirect As Boolean) As String
        Dim edrLogData As DataRow
        Dim edrLogIndex As DataRow
        Try
            edrLogData = RSModel.dsData.Tables("LogData").NewRow()
            edrLogData(0) = GetStringKey()
            edrLogData(1) = dataText
            edrLogData(2) = seq
            RSModel.dsData.Tables("LogData").Rows.Add(edrLogData)

            If Not isDirect Then
                edrLogIndex = RSModel.dsData.Tables("LogDataIndex").NewRow()
                edrLogIndex(0) = GetStringKey()
                edrLogIndex("LogItemId") = LogItemKey
                edrLogIndex("LogDataId") = edrLogData(0)
                RSModel.dsData.Tables("LogDataIndex").Rows.Add(edrLogIndex)
            End If
            Return CStr(edrLogData(0))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function ' LogData

    ''' <summary>
    ''' Null or empty gives ""; shorter strings come back unchanged; otherwise the first limit
    ''' characters are kept.
    ''' </summary>
    Private Function StringLimit(ByVal str As String, ByVal limit As Integer) As String
        If String.IsNullOrEmpty(str) Then
            Return ""
        End If
        If str.Length < limit Then
            Return str
        End If
        Return str.Substring(0, limit)
    End Function ' StringLimit

    ''' <summary>
    ''' Get contact details from database
    ''' </summary>
    ''' <returns>true if located, false if not</returns>
    ''' <remarks>Checks main email address</remarks>
    Public Function FindContact() As Boolean

        Try
            ' A sender already checked and matched is not looked up again; a checked sender with
            ' no match is looked up again.
            If RSModel.IsChecked And RSModel.ContactId <> "" Then Return True
            ' The flag is set before the lookup, so NewContact is allowed even when no match is
            ' found. It is reset only if an exception is thrown.
            RSModel.IsChecked = True

            Cursor.Current = Cursors.WaitCursor

            activeInspector = Globals.ThisAddIn.Application.ActiveInspector
            RSModel.EmailAddress = CType(activeInspector.CurrentItem, Outlook.MailItem).SenderEmailAddress
            RSModel.SenderName = CType(activeInspector.CurrentItem, Outlook.MailItem).SenderName
            ' The model's lookup also sets ContactId, DisplayName, Descriptor and Status. If an
            ' exception is thrown, the function reaches its end and returns the default, False.
            Return RSModel.FindContact(RSModel.EmailAddress)
        Catch ex As Exception
            'nothing else we can do, but the sender stays unchecked
            RSModel.IsChecked = False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function 'FindContact

    ''' <summary>
    ''' Find recipient of sent mail
    ''' </summary>
    ''' <returns>True or False</returns>
    ''' <remarks>Assumes first address only in list</remarks>
    Public Function FindRecipient() As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor

            activeInspector = Globals.ThisAddIn.Application.ActiveInspector
            Dim rcpt As Outlook.Recipients = CType(activeInspector.CurrentItem, Outlook.MailItem).Recipients
            ' Outlook collections are 1-based, so this is the first recipient; an empty list
            ' throws and the function returns False. IsChecked is not changed here.
            RSModel.EmailAddress = rcpt.Item(1).Address
            Return RSModel.FindContact(RSModel.EmailAddress)
        Catch ex As Exception
            'nothing else we can do
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function ' FindRecipient

    ''' <summary>
    ''' Create a new contact in the database
    ''' </summary>
    ''' <param name="descriptor">Client or Candidate</param>
    ''' <remarks>Assumes that sender if always the main contact, and not copied party</remarks>
    Public Sub NewContact(ByVal descriptor As Integer)
        Dim ofrm As NewContact

        Try
            If RSModel.IsChecked = False Then
                MessageBox.Show("Please click 'Find Sender' to check if already in database")
                Exit Sub
            End If
            ' A contact may only be created after a check that found no match.
            If RSModel.ContactId <> "" Then
                MessageBox.Show("The sender is already in the database")
                Exit Sub
            End If

            Dim edrContact As DataRow
            Dim edrCandidate As DataRow
            edrContact = RSModel.dsData.Tables("Contacts").NewRow()

            ' The row is added before the dialog opens, and ContactId is set at once so the
            ' NewContact form can edit this row by its key.
            edrContact(0) = GetStringKey()
            RSModel.ContactId = CStr(edrContact(0))
            edrContact(1) = descriptor
            ' Descriptor 1 means Client and 2 means Candidate; any other value leaves Type unset.
            If descriptor = 1 Then
                edrContact("Type") = "Client"
            ElseIf descriptor = 2 Then
                edrContact("Type") = "Candidate"
            End If
            edrContact("Email") = RSModel.EmailAddress
            edrContact("Check1") = False
            edrContact("Check2") = False
            edrContact("RegDate") = Date.Now
            edrContact("HasSkills") = False
            edrContact("HasCertifications") = False

            ' Names are split only when there are exactly two words. "Ann Lee" becomes Ann and
            ' Lee, but "Ann" or "Ann B Lee" leave all three name fields blank for the user to
            ' fill.
            Dim splits() As String = RSModel.SenderName.Trim().Split(" "c)
            If splits.Length = 2 Then
                edrContact("FirstName") = splits(0)
                edrContact("LastName") = splits(1)
                edrContact("DisplayName") = splits(0) + " " + splits(1)
            Else
                edrContact("FirstName") = ""
                edrContact("LastName") = ""
                edrContact("DisplayName") = ""
            End If

            RSModel.dsData.Tables("Contacts").Rows.Add(edrContact)

            ofrm = New NewContact(RSModel)

            ofrm.Contact(CStr(edrContact(0)))

            Dim dr As DialogResult = ofrm.ShowDialog()
            ofrm.Dispose()
            Select Case dr
                Case DialogResult.OK
                    ' If the form left DisplayName blank, it is rebuilt from the first and last
                    ' names.
                    If String.IsNullOrEmpty(edrContact("DisplayName").ToString().Trim()) Then
                        edrContact("DisplayName") = edrContact("FirstName").ToString().Trim() + " " + edrContact("LastName").ToString().Trim()
                    End If
                    If CInt(edrContact(1)) = 2 Then
                        ' A candidate also gets a Candidates row that shares the contact's key.
                        edrCandidate = RSModel.dsData.Tables("Candidates").NewRow()
                        edrCandidate(0) = edrContact(0)
                        edrCandidate(1) = 2
                        edrCandidate("Placed") = False
                        RSModel.dsData.Tables("Candidates").Rows.Add(edrCandidate)
                    End If
                    RSModel.IsChecked = True
                    RSModel.DisplayName = edrContact("DisplayName").ToString()
                    RSModel.Descriptor = CInt(edrContact(1))
                    Globals.ThisAddIn.DataSave.SaveData(RSModel.dsData)
                    RSModel.dsData.AcceptChanges()
                    ' Listeners receive the key only after the save has completed.
                    RaiseEvent ContactAdded(CStr(edrContact(0)))
                    MessageBox.Show(edrContact("DisplayName").ToString() & " added to RS database", "Recruit Studio")
                ' Only OK and Cancel are handled. Cancel removes the provisional row and clears
                ' ContactId, so the sender can be checked and added again.
                Case DialogResult.Cancel
                    RSModel.dsData.Tables("Contacts").Rows.Remove(edrContact)
                    RSModel.ContactId = ""
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub ' NewContact


    ''' <summary>
    ''' Handle attachments list
    ''' </summary>
    Public Sub Attachments()
        Dim currentMonth As String = Today.ToString("MMyyyy")
        Dim mailAttachments As Outlook.Attachments
        Dim edr As DataRow
        Dim filestring As String
        Dim fileRef As String
        Dim rowCount As Integer
        Dim dlgResult As DialogResult
        Dim copyDone As Boolean
        Dim saved As Boolean
        Dim frmShowAttachments As ShowAttachments
        Dim localFileString As String
        Dim attachment As Outlook.Attachment
        Dim atype As Integer
        Dim edrAttach As DataRow

        Try
            ' Late-bound access to the open item's attachments; a current item without attachments
            ' throws and is reported by the catch below.
            mailAttachments = Globals.ThisAddIn.Application.ActiveInspector().CurrentItem.Attachments
            If mailAttachments.Count = 0 Then Exit Sub

            CreateAttachmentsTable()

            ' One row is added per attachment, in Outlook's order. The loop below relies on that
            ' order, using its row counter as the 1-based attachment index.
            For Each attachment In mailAttachments
                edr = dtAttachments.NewRow()

                edr("CVDatabase") = False
                edr("Attachments") = False
                edr("Filename") = IO.Path.GetFileNameWithoutExtension(attachment.FileName)
                edr("FileType") = IO.Path.GetExtension(attachment.FileName)

                dtAttachments.Rows.Add(edr)
            Next
            ' The table is reused across calls, so the read-only flag must be reset each time.
            ' Without a matched contact, attaching to a record is locked in the dialog.
            dtAttachments.Columns("Attachments").ReadOnly = False
            If String.IsNullOrEmpty(RSModel.ContactId) Then
                dtAttachments.Columns("Attachments").ReadOnly = True
            End If

            frmShowAttachments = New ShowAttachments(dtAttachments)
            dlgResult = frmShowAttachments.ShowDialog()
            frmShowAttachments.Dispose()

            If dlgResult = DialogResult.Cancel Then Exit Sub

            copyDone = False
            rowCount = 0
            For Each edr In dtAttachments.Rows
                fileRef = ""
                rowCount += 1

                ' CV route: the file is saved to the temp folder, uploaded under CVDatabase with a
                ' month folder (MMyyyy, two-digit month then four-digit year), and then the temp
                ' copy is deleted.
                If CBool(edr("CVDatabase")) Then
                    filestring = CStr(edr("Filename") + edr("FileType"))
                    localFileString = IO.Path.GetTempPath + filestring
                    mailAttachments.Item(rowCount).SaveAsFile(localFileString)
                    fileRef = "CVDatabase\" & currentMonth & "\" & filestring
                    ' A name already taken on the server gets a new key, so the earlier file is kept.
                    If Globals.ThisAddIn.DataFiles.FileExists(fileRef) Then fileRef = "CVDatabase\" & currentMonth & "\" & edr("Filename") & "-" & GetStringKey() & edr("FileType")
                    saved = SaveToFileServer(localFileString, fileRef)
                    IO.File.Delete(localFileString)
                    ' A failed upload skips the Attachments step for this file too, so no record
                    ' can point to a file that was not stored.
                    If Not saved Then Continue For
                    copyDone = True
                End If

                If CBool(edr("Attachments")) Then
                    If RSModel.IsChecked = True Then
                        If RSModel.ContactId <> "" Then
                            ' The extension picks the attachment type code. Word, RTF and text
                            ' files get 1 when the contact's descriptor is 1 and 2 otherwise, and
                            ' unlisted extensions fall to 14.
                            Select Case CStr(edr("FileType")).ToLower
                                Case ".doc", ".docx", ".rtf", ".txt"
                                    If RSModel.Descriptor = 1 Then
                                        atype = 1
                                    Else
                                        atype = 2
                                    End If
                                Case ".htm"
                                    atype = 12
                                Case ".pdf"
                                    atype = 19
                                Case ".xls", ".xlsx"
                                    atype = 22
                                Case ".bmp", ".gif", ".jpg", ".jpeg", ".tif"
                                    atype = 16
                                Case Else
                                    atype = 14
                            End Select

                            ' A file already uploaded as a CV is not uploaded again; its
                            ' CVDatabase path is used as the record's reference.
                            If Not CBool(edr("CVDatabase")) Then
                                fileRef = "Vacancies\" & currentMonth & "\" & edr("Filename") + edr("FileType")
                                If Globals.ThisAddIn.DataFiles.FileExists(fileRef) Then fileRef = "Vacancies\" & currentMonth & "\" & edr("Filename") & "-" & GetStringKey() & edr("FileType")
                                localFileString = IO.Path.GetTempPath + CStr(edr("Filename") + edr("FileType"))
                                mailAttachments.Item(rowCount).SaveAsFile(localFileString)
                                saved = SaveToFileServer(localFileString, fileRef)
                                IO.File.Delete(localFileString)
                                If Not saved Then Continue For
                                copyDone = True
                            End If

                            edrAttach = RSModel.dsData.Tables("Attachments").NewRow()

                            edrAttach(0) = GetStringKey()
                            edrAttach("Id") = RSModel.ContactId
                            edrAttach("Type") = 0
                            edrAttach("AttachmentType") = atype
                            edrAttach("Ref") = fileRef
                            edrAttach("Folder") = IO.Path.GetDirectoryName(fileRef)
                            edrAttach("Filename") = IO.Path.GetFileName(fileRef)
                            edrAttach("DateAttached") = Date.Today

                            RSModel.dsData.Tables("Attachments").Rows.Add(edrAttach)
                            ' Each attachment record is saved as soon as it is made, so a later
                            ' failure in the loop does not lose the earlier records.
                            Globals.ThisAddIn.DataSave.SaveData(RSModel.dsData)
                            RSModel.dsData.AcceptChanges()
                        End If
                    End If
                End If
            Next

            ' The message reflects uploads only; records linked to an existing CV path also set
            ' copyDone through the CV step.
            If copyDone Then
                MessageBox.Show("Files saved to RS database", "Recruit Studio")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub ' Attachments

    Public Function SaveToFileServer(ByVal SourceFile As String, ByVal TargetFile As String) As Boolean
        Dim byteArr As Byte()
        Dim j As Integer

        ' The file is polled every 500 ms and the method gives up after 10 polls, about five
        ' seconds, which allows time for SaveAsFile to finish writing.
        While IO.File.Exists(SourceFile) = False
            Threading.Thread.Sleep(500)
            j += 1
            If j = 10 Then Return False
        End While

        Try
            Cursor.Current = Cursors.WaitCursor

            byteArr = ToByteArray(SourceFile)
            ' The result of the file service's SaveFile is passed back as the upload result.
            Return Globals.ThisAddIn.DataFiles.SaveFile(TargetFile, byteArr)
        Catch ex As System.Net.Sockets.SocketException
            MessageBox.Show("RS File Service not available", "Recruit Studio")
            Return False
        Catch ex As System.IO.IOException
            MessageBox.Show("File may be in use by another program", "Recruit Studio")
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function ' SaveToFileServer

    Public Function ToByteArray(ByVal FileName As String) As Byte()
        ' The stream is opened outside the Try block, so an error opening the file reaches the
        ' caller; SaveToFileServer reports it as a file in use.
        Dim fileStream As IO.FileStream = New IO.FileStream(FileName, IO.FileMode.Open)
        Dim binaryReader As IO.BinaryReader = New IO.BinaryReader(fileStream)
        Try
            ' The whole file is read in one call; the Finally block closes the reader and the
            ' stream on every path.
            Return binaryReader.ReadBytes(CInt(fileStream.Length))
        Catch
            Return Nothing
        Finally
            binaryReader.Close()
            fileStream.Close()
        End Try
    End Function

    Public Function GetStringKey() As String
        Try
            ' A key is made of a random number from 100000 to 999998, a dash, a random number from
            ' 1000 to 9998, a dash, the year minus 2000, and then the day of the year with no
            ' padding.
            Return (Globals.ThisAddIn.RandomNo.Next(100000, 999999).ToString + "-" + Globals.ThisAddIn.RandomNo.Next(1000, 9999).ToString + "-" + (Now.Year - 2000).ToString + Now.DayOfYear.ToString())
        Catch ex As Exception
            ' If RandomNo or the add-in cannot be reached, the current time as an OLE Automation
            ' date string is used instead.
            Return Now.ToOADate().ToString()
        End Try
    End Function 'GetStringKey

    Private Sub CreateAttachmentsTable()
        Dim edcColumn As DataColumn

        ' Later calls keep the existing columns and only clear the rows, so per-call settings such
        ' as ReadOnly carry over unless they are reset.
        If Not dtAttachments Is Nothing Then
            dtAttachments.Clear()
            Return
        End If

        dtAttachments = New DataTable()

        edcColumn = New DataColumn()
        With edcColumn
            .DataType = System.Type.GetType("System.String")
            .ColumnName = "FileName"
        End With
        dtAttachments.Columns.Add(edcColumn)

        edcColumn = New DataColumn()
        With edcColumn
            .DataType = System.Type.GetType("System.String")
            .ColumnName = "FileType"
        End With
        dtAttachments.Columns.Add(edcColumn)

        ' The two Boolean columns hold the user's per-file choices from ShowAttachments: upload as
        ' a CV, or link to the contact.
        edcColumn = New DataColumn()
        With edcColumn
            .DataType = System.Type.GetType("System.Boolean")
            .ColumnName = "CVDatabase"
        End With
        dtAttachments.Columns.Add(edcColumn)

        edcColumn = New DataColumn()
        With edcColumn
            .DataType = System.Type.GetType("System.Boolean")
            .ColumnName = "Attachments"
        End With
        dtAttachments.Columns.Add(edcColumn)
    End Sub ' CreateAttachmentsTable
End Class 'RSControl
