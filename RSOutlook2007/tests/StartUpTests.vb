Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' Checks the add-in at start-up, first with the fixture's connected host and then with a second
''' host that the test expects to be unconnected.
''' </summary>
<Collection("AddIn")>
Public Class StartUpTests
    Inherits WindowTests

    Public Sub New(ByVal fixture As AddInFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub StartsConnectedAndReadWindowLoadsRibbon1()
        Assert.True(Globals.ThisAddIn.connected)
        ' After start-up, the Contacts table in dsData carries ContactId as its primary key.
        Assert.Equal("ContactId", Globals.ThisAddIn.dsData.Tables("Contacts").PrimaryKey(0).ColumnName)
        Dim window = Open(Mail("Ann Lee", "ann@start.example", "Hello", "Body"))
        Dim ribbon As Ribbon1 = window.Ribbons.OfType(Of Ribbon1)().Single()
        Assert.Equal("Find Sender", ribbon.ToggleButton1.Label)
        ' Button2 stays disabled until a find has run.
        Assert.False(ribbon.Button2.Enabled)
    End Sub

    <Fact>
    Public Sub WithoutServerRibbonsLoadActionsReturnQuietlyAndNewConnectionSaves()
        Dim host = AddInFixture.StartAddIn(1)
        Try
            Assert.False(Globals.ThisAddIn.connected)
            Using dialogs As New Dialogs()
                ' Finding a recipient without a connection must return without showing anything.
                Open(New MailItem With {.To = "ann@start.example"}, True, host).Ribbons.OfType(Of Ribbon2)().Single().ToggleButton1.PerformClick()
                Dim window = Open(Mail("Ann Lee", "ann@start.example", "Hello", "Body"), False, host)
                Dim ribbon As Ribbon1 = window.Ribbons.OfType(Of Ribbon1)().Single()
                ribbon.ToggleButton1.PerformClick()
                ' The read ribbon's find also shows nothing, and its gallery stays hidden.
                Assert.False(ribbon.Gallery1.Visible)
                dialogs.Answer(Of Credentials)(Sub(f)
                                                   f.TextBox1.Text = "rs.example"
                                                   f.NumericUpDown1.Value = 9000
                                                   f.ComboBox1.SelectedItem = "http"
                                                   f.Button1.PerformClick()
                                               End Sub)
                ' Button1 opens Credentials, saves the server, port and protocol, and asks for a
                ' restart.
                ribbon.Button1.PerformClick()
                Assert.Equal({"You must close and re-open Outlook for the change to take effect"}, dialogs.Messages)
            End Using
            ' Reload proves that all three values were persisted.
            Global.RSOutlook2007.My.Settings.Reload()
            Assert.Equal("rs.example", Global.RSOutlook2007.My.Settings.Connection)
            Assert.Equal(9000, Global.RSOutlook2007.My.Settings.ChannelNo)
            Assert.Equal("http", Global.RSOutlook2007.My.Settings.Protocol)
        Finally
            ' Puts Globals.ThisAddIn back on the fixture's host and applies its port again, so
            ' later tests in the collection do not run against this host or the saved rs.example
            ' settings.
            Globals.ThisAddIn = CType(fixture.Host.AddIn, ThisAddIn)
            AddInFixture.PointAt(fixture.Port)
        End Try
    End Sub
End Class
