' Adds a mail-read ribbon to Outlook and passes each button press to an RSControl controller. The
' controller is created when the ribbon loads and shut down when it closes. Every action except
' New Connection returns silently while Globals.ThisAddIn.connected is false. Gallery1 both shows
' the sender lookup result and stores its outcome in its Label: "Details" means no lookup has run,
' "Not Found" means the lookup failed, and any other text is the found contact's name.
' Button5_Click reads that label. The lookup result, or a new contact from the controller, decides
' which of the initially disabled buttons become enabled.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms

Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

    'Required by the Visual Studio Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Tab2 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    ''' <summary>
    ''' Button2 and Button3 start disabled. ToggleButton1_Click enables them when the sender is not
    ''' found, and OnContactAdded disables them again once a contact exists.
    ''' </summary>
    Friend WithEvents Button2 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button3 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button4 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    ''' <summary>
    ''' Button5 starts disabled and is enabled only after a successful lookup or a ContactAdded
    ''' event.
    ''' </summary>
    Friend WithEvents Button5 As Microsoft.Office.Tools.Ribbon.RibbonButton
    ''' <summary>
    ''' CheckBox2 and CheckBox3 are kept as opposites by their click handlers. Only
    ''' CheckBox2.Checked is passed on, as the first argument of ContentToLog.
    ''' </summary>
    Friend WithEvents CheckBox2 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents CheckBox3 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents ToggleButton1 As Microsoft.Office.Tools.Ribbon.RibbonToggleButton
    ''' <summary>
    ''' Gallery1 starts hidden with the label "Details". Each lookup or added contact makes it
    ''' visible and replaces its items.
    ''' </summary>
    Friend WithEvents Gallery1 As Microsoft.Office.Tools.Ribbon.RibbonGallery
    Friend WithEvents Group5 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button1 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group6 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CheckBox1 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents Box1 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents Group7 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Label1 As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents Label2 As Microsoft.Office.Tools.Ribbon.RibbonLabel

    ''' <summary>
    ''' Created in Ribbon1_Load and set to Nothing in Ribbon1_Close, so handlers that use it assume
    ''' the ribbon is loaded.
    ''' </summary>
    Dim Controller As RSControl
    ''' <summary>
    ''' Holds the result of the latest FindContact call. Button5_Click checks it after triggering a
    ''' lookup itself.
    ''' </summary>
    Dim senderFound As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Runs the parameterless constructor first so InitializeComponent has built the controls
        ' before the ribbon joins the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only the designer's component list is disposed here. The controller is released in
            ' Ribbon1_Close instead.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RibbonDropDownItemImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem
        Me.Tab1 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Tab2 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Group1 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.ToggleButton1 = New Microsoft.Office.Tools.Ribbon.RibbonToggleButton
        Me.Gallery1 = New Microsoft.Office.Tools.Ribbon.RibbonGallery
        Me.Group2 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Button2 = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Button3 = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Group3 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Button4 = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Group4 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Button5 = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.CheckBox2 = New Microsoft.Office.Tools.Ribbon.RibbonCheckBox
        Me.CheckBox3 = New Microsoft.Office.Tools.Ribbon.RibbonCheckBox
        Me.Group5 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Button1 = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Group6 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Box1 = New Microsoft.Office.Tools.Ribbon.RibbonBox
        Me.CheckBox1 = New Microsoft.Office.Tools.Ribbon.RibbonCheckBox
        Me.Group7 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Label1 = New Microsoft.Office.Tools.Ribbon.RibbonLabel
        Me.Label2 = New Microsoft.Office.Tools.Ribbon.RibbonLabel
        Me.Tab1.SuspendLayout()
        Me.Tab2.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Group4.SuspendLayout()
        Me.Group5.SuspendLayout()
        Me.Group6.SuspendLayout()
        Me.Group7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'Tab2
        '
        Me.Tab2.Groups.Add(Me.Group1)
        Me.Tab2.Groups.Add(Me.Group2)
        Me.Tab2.Groups.Add(Me.Group3)
        Me.Tab2.Groups.Add(Me.Group4)
        Me.Tab2.Groups.Add(Me.Group5)
        Me.Tab2.Groups.Add(Me.Group6)
        Me.Tab2.Groups.Add(Me.Group7)
        Me.Tab2.Label = "Recruit Studio"
        Me.Tab2.Name = "Tab2"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.ToggleButton1)
        Me.Group1.Items.Add(Me.Gallery1)
        Me.Group1.Label = "Database Lookup"
        Me.Group1.Name = "Group1"
        '
        'ToggleButton1
        '
        Me.ToggleButton1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ToggleButton1.Image = My.Resources.Resources.database_searc_32x32
        Me.ToggleButton1.Label = "Find Sender"
        Me.ToggleButton1.Name = "ToggleButton1"
        Me.ToggleButton1.ShowImage = True
        '
        'Gallery1
        '
        Me.Gallery1.ColumnCount = 1
        Me.Gallery1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Gallery1.Image = My.Resources.Resources.contact_32x32
        RibbonDropDownItemImpl1.Label = "Please click Find Sender to lookup details."
        Me.Gallery1.Items.Add(RibbonDropDownItemImpl1)
        Me.Gallery1.Label = "Details"
        Me.Gallery1.Name = "Gallery1"
        Me.Gallery1.ShowImage = True
        Me.Gallery1.Visible = False
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.Button2)
        Me.Group2.Items.Add(Me.Button3)
        Me.Group2.Label = "Add As New Contact"
        Me.Group2.Name = "Group2"
        '
        'Button2
        '
        Me.Button2.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button2.Enabled = False
        Me.Button2.Image = My.Resources.Resources.candidate30_transp
        Me.Button2.Label = "New Candidate"
        Me.Button2.Name = "Button2"
        Me.Button2.ShowImage = True
        '
        'Button3
        '
        Me.Button3.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button3.Enabled = False
        Me.Button3.Image = My.Resources.Resources.client30_transp
        Me.Button3.Label = "New Client"
        Me.Button3.Name = "Button3"
        Me.Button3.ShowImage = True
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.Button4)
        Me.Group3.Label = "Add Attachments"
        Me.Group3.Name = "Group3"
        '
        'Button4
        '
        Me.Button4.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button4.Image = My.Resources.Resources.document_add_32x32
        Me.Button4.Label = "Add To Database"
        Me.Button4.Name = "Button4"
        Me.Button4.ShowImage = True
        '
        'Group4
        '
        Me.Group4.Items.Add(Me.Button5)
        Me.Group4.Items.Add(Me.CheckBox2)
        Me.Group4.Items.Add(Me.CheckBox3)
        Me.Group4.Label = "Create RS Log from Email"
        Me.Group4.Name = "Group4"
        '
        'Button5
        '
        Me.Button5.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button5.Enabled = False
        Me.Button5.Image = My.Resources.Resources.email_forward_32x32
        Me.Button5.Label = "Selected Content To Log"
        Me.Button5.Name = "Button5"
        Me.Button5.ShowImage = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Checked = True
        Me.CheckBox2.Label = "Selected Text"
        Me.CheckBox2.Name = "CheckBox2"
        '
        'CheckBox3
        '
        Me.CheckBox3.Label = "All Text"
        Me.CheckBox3.Name = "CheckBox3"
        '
        'Group5
        '
        Me.Group5.Items.Add(Me.Button1)
        Me.Group5.Label = "RS Database"
        Me.Group5.Name = "Group5"
        '
        'Button1
        '
        Me.Button1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button1.Image = My.Resources.Resources.database_connect_32x32
        Me.Button1.Label = "New Connection"
        Me.Button1.Name = "Button1"
        Me.Button1.ShowImage = True
        Me.Button1.SuperTip = "Click to target an RS database"
        '
        'Group6
        '
        Me.Group6.Items.Add(Me.Box1)
        Me.Group6.Items.Add(Me.CheckBox1)
        Me.Group6.Label = "Inbox"
        Me.Group6.Name = "Group6"
        '
        'Box1
        '
        Me.Box1.Name = "Box1"
        Me.Box1.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Label = "Auto process Inbox"
        Me.CheckBox1.Name = "CheckBox1"
        '
        'Group7
        '
        Me.Group7.Items.Add(Me.Label1)
        Me.Group7.Items.Add(Me.Label2)
        Me.Group7.Label = "About"
        Me.Group7.Name = "Group7"
        '
        'Label1
        '
        Me.Label1.Label = "Version 3.2"
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        Me.Label2.Label = "July 2014"
        Me.Label2.Name = "Label2"
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Outlook.Mail.Read"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.Tab2)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Tab2.ResumeLayout(False)
        Me.Tab2.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()
        Me.Group4.ResumeLayout(False)
        Me.Group4.PerformLayout()
        Me.Group5.ResumeLayout(False)
        Me.Group5.PerformLayout()
        Me.Group6.ResumeLayout(False)
        Me.Group6.PerformLayout()
        Me.Group7.ResumeLayout(False)
        Me.Group7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The click handlers for the three check boxes and the ContactAdded handler are attached here
    ''' rather than with Handles, so they can be detached in Ribbon1_Close.
    ''' </summary>
    Private Sub Ribbon1_Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        Controller = New RSControl

        ' Restores the saved inbox setting before the click handler is attached, so this
        ' assignment does not go through CheckBox1_Click.
        CheckBox1.Checked = My.Settings.ProcessInbox
        AddHandler CheckBox1.Click, AddressOf CheckBox1_Click
        AddHandler Controller.ContactAdded, AddressOf OnContactAdded

        AddHandler CheckBox2.Click, AddressOf CheckBox2_Click
        AddHandler CheckBox3.Click, AddressOf CheckBox3_Click
    End Sub

    Private Sub Ribbon1_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Close
        ' The controller is shut down before its event handler is detached and the reference is
        ' dropped.
        Controller.CloseDown()

        RemoveHandler CheckBox1.Click, AddressOf CheckBox1_Click
        RemoveHandler Controller.ContactAdded, AddressOf OnContactAdded

        RemoveHandler CheckBox2.Click, AddressOf CheckBox2_Click
        RemoveHandler CheckBox3.Click, AddressOf CheckBox3_Click

        Controller = Nothing
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button2.Click
        If Not Globals.ThisAddIn.connected Then Return
        ' Passes 2 for a new candidate, matching OnContactAdded, which treats every type value
        ' other than 1 as Candidate.
        Controller.NewContact(2)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button3.Click
        If Not Globals.ThisAddIn.connected Then Return
        ' Passes 1 for a new client, the value that OnContactAdded and ToggleButton1_Click both
        ' display as "Type: Client".
        Controller.NewContact(1)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button4.Click
        If Not Globals.ThisAddIn.connected Then Return
        Controller.Attachments()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button5.Click
        If Not Globals.ThisAddIn.connected Then Return

        ' A "Details" label means no lookup has run yet, so the lookup is performed here. The log
        ' is written only if the sender is found.
        If Gallery1.Label = "Details" Then
            ' The event args are passed as Nothing, which works because ToggleButton1_Click never
            ' reads them.
            ToggleButton1_Click(Me, Nothing)
            If Not senderFound Then Return
        End If

        ' Reached after an earlier failed lookup, because a failed lookup here would already have
        ' returned at the senderFound check.
        If Gallery1.Label = "Not Found" Then
            MessageBox.Show("You cannot save a log unless the sender is in the database")
            Return
        End If

        ' The second argument is always True on this path.
        Controller.ContentToLog(CheckBox2.Checked, True)
    End Sub

    Private Sub OnContactAdded(ByVal Id As String)
        If Not Globals.ThisAddIn.connected Then Return

        ' The gallery is cleared before the row lookup. If the Id is not found, the method exits
        ' with the gallery left empty.
        Gallery1.Items.Clear()

        Dim thisRow As DataRow
        Dim item1 As New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem

        ' Rows.Find searches by the Contacts table's primary key and returns Nothing when no row
        ' has that key.
        thisRow = Controller.RSModel.dsData.Tables("Contacts").Rows.Find(Id)
        If thisRow Is Nothing Then Exit Sub
        Gallery1.Visible = True
        Gallery1.Label = thisRow.Item("DisplayName").ToString

        item1.Label = "Name: " & thisRow.Item("DisplayName").ToString
        Gallery1.Items.Add(item1)

        Dim item2 As New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem
        ' Column index 1 holds the contact type: 1 displays as Client, and any other value
        ' displays as Candidate.
        If CInt(thisRow.Item(1)) = 1 Then
            item2.Label = "Type: Client"
        Else
            item2.Label = "Type: Candidate"
        End If
        Gallery1.Items.Add(item2)

        Button2.Enabled = False
        Button3.Enabled = False
        Button5.Enabled = True
    End Sub

    Private Sub ToggleButton1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ToggleButton1.Click
        If Not Globals.ThisAddIn.connected Then Return

        Gallery1.Items.Clear()
        Dim item1 As New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem
        ' The toggle's Checked state is overwritten below, so after each click it shows whether
        ' the sender was found, not the user's click.
        senderFound = Controller.FindContact()
        Gallery1.Visible = True

        If senderFound Then
            Button5.Enabled = True
            ToggleButton1.Checked = True

            item1.Label = "Name: " & Controller.RSModel.DisplayName
            Gallery1.Label = Controller.RSModel.DisplayName
            Gallery1.Items.Add(item1)

            Dim item2 As New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem
            If Controller.RSModel.Descriptor = 1 Then
                item2.Label = "Type: Client"
            Else
                item2.Label = "Type: Candidate"
            End If
            Gallery1.Items.Add(item2)

            Dim item3 As New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem
            item3.Label = "Status: " & Controller.RSModel.Status
            Gallery1.Items.Add(item3)
        Else
            Button2.Enabled = True
            Button3.Enabled = True
            ToggleButton1.Checked = False
            ' This label is what Button5_Click later checks to refuse saving a log.
            Gallery1.Label = "Not Found"

            item1.Label = "Sender not found in RS Database"
            Gallery1.Items.Add(item1)
        End If
    End Sub

    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        ' The other box's handler is detached around the assignment, so updating it cannot trigger
        ' the reverse update.
        RemoveHandler CheckBox3.Click, AddressOf CheckBox3_Click
        CheckBox3.Checked = Not CheckBox2.Checked
        AddHandler CheckBox3.Click, AddressOf CheckBox3_Click
    End Sub

    Private Sub CheckBox3_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        RemoveHandler CheckBox2.Click, AddressOf CheckBox2_Click
        CheckBox2.Checked = Not CheckBox3.Checked
        AddHandler CheckBox2.Click, AddressOf CheckBox2_Click
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button1.Click
        ' Not guarded by the connected check, because this is how a database connection is made.
        Controller.Connect()
    End Sub

    Private Sub CheckBox1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        ' Saved at once, so the choice persists and is restored by Ribbon1_Load next time.
        My.Settings.ProcessInbox = CheckBox1.Checked
        My.Settings.Save()
    End Sub

End Class
