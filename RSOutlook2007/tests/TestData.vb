''' <summary>Rows and mails that the tests start from, and what the server holds.</summary>
Public Module TestData
    Public ReadOnly Month As String = Date.Today.ToString("MMyyyy")

    Public Function Query(ByVal sql As String) As DataTable
        Return Globals.ThisAddIn.DataServer.SQLQuery(sql)
    End Function

    ''' <summary>Saves a Contacts row through the add-in's data service and returns its key.</summary>
    Public Function AddContact(ByVal email As String, ByVal descriptor As Integer, Optional ByVal column As String = "Email") As String
        Dim ds As DataSet = Globals.ThisAddIn.dsData.Clone()
        Dim row As DataRow = ds.Tables("Contacts").NewRow()
        row("ContactId") = Guid.NewGuid().ToString("N").Substring(0, 20)
        row("Descriptor") = descriptor
        row("DisplayName") = "Ann Lee"
        row("ContactStatus") = "Active"
        row(column) = email
        ds.Tables("Contacts").Rows.Add(row)
        Globals.ThisAddIn.DataSave.SaveData(ds)
        Return CStr(row("ContactId"))
    End Function

    ''' <summary>Saves a row of all the table's columns through the add-in's data service.</summary>
    Public Sub Seed(ByVal table As String, ByVal ParamArray values As Object())
        Dim ds As DataSet = Globals.ThisAddIn.dsData.Clone()
        ds.Tables(table).Rows.Add(values)
        Globals.ThisAddIn.DataSave.SaveData(ds)
    End Sub

    ''' <summary>A received mail, with attachment files of those names holding their own names.</summary>
    Public Function Mail(ByVal sender As String, ByVal address As String, ByVal subject As String, ByVal body As String, ByVal ParamArray attachments As String()) As MailItem
        Dim item As New MailItem With {.SenderName = sender, .SenderEmailAddress = address, .Subject = subject, .Body = body, .ReceivedTime = New Date(2026, 12, 2, 9, 30, 0)}
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For Each name As String In attachments
            File.WriteAllText(Path.Combine(folder, name), name)
            item.Attachments.Add(Path.Combine(folder, name))
        Next
        Return item
    End Function
End Module
