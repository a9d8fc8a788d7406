''' <summary>
''' The add-in's start. It connects to the RS server named by the settings, takes the schema of the
''' tables the add-in uses, and hands new mail to EmailReceived while Auto process Inbox is on.
''' </summary>
Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddIn

    Public RandomNo As Random
    Public DataFiles As RSDBService1.RSFiles1
    Public DataServer As RSDBService1.RSServer1
    Public DataSave As RSDBService1.RSSave1
    Public dsData As DataSet = New DataSet()
    Public connected As Boolean = False
    Private inbox As EmailReceived = New EmailReceived()

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        Globals.ThisAddIn = Me
        RandomNo = New Random()
        AddHandler Application.NewMail, AddressOf Application_NewMail
        Try
            Dim url As String = My.Settings.Protocol & "://" & My.Settings.Connection & ":" & My.Settings.ChannelNo & "/"
            DataFiles = CType(Activator.GetObject(GetType(RSDBService1.RSFiles1), url & "RSFiles1"), RSDBService1.RSFiles1)
            DataServer = CType(Activator.GetObject(GetType(RSDBService1.RSServer1), url & "RSServer1"), RSDBService1.RSServer1)
            DataSave = CType(Activator.GetObject(GetType(RSDBService1.RSSave1), url & "RSSave1"), RSDBService1.RSSave1)
            connected = DataFiles.Ping() IsNot Nothing
            For Each tableName As String In New String() {"Contacts", "Candidates", "Sectors", "Users", "LogItems", "LogData", "LogDataIndex", "Attachments"}
                Dim dtSchema As DataTable = DataServer.SQLQuery("Select * From " & tableName & " Where 1 = 0")
                dtSchema.TableName = tableName
                dsData.Tables.Add(dtSchema)
            Next
        Catch ex As Exception
            ' No server answers, or the settings name none: the ribbons still load and every
            ' database action returns quietly.
            connected = False
        End Try
    End Sub

    Private Sub Application_NewMail(ByVal item As Object)
        If My.Settings.ProcessInbox Then inbox.NewEmail(item)
    End Sub
End Class

Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
End Class
