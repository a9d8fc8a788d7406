' Ribbon code that looks up the current mail recipient through an RSControl and lets the user save
' a log for that recipient. Load creates the controller and attaches the two checkbox handlers,
' and Close shuts the controller down and detaches them. The toggle button runs the lookup and
' fills the gallery. The save button then uses the gallery label and the recipientFound flag left
' by that lookup to decide whether to log.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms
Public Class Ribbon2

    Dim Controller As RSFunctions2.RSControl
    ''' <summary>
    ''' Each lookup overwrites this flag, and the save button reads it right after running its own
    ''' lookup.
    ''' </summary>
    Private recipientFound As Boolean = False

    Private Sub Ribbon2_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        'Ribbon is loaded - therefore initiate the RSControl
        Controller = New RSFunctions2.RSControl()
        AddHandler CheckBox2.Click, AddressOf Me.CheckBox2_Click
        AddHandler CheckBox3.Click, AddressOf Me.CheckBox3_Click
    End Sub

    Private Sub Ribbon2_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Close
        Controller.CloseDown()
        Controller = Nothing
        RemoveHandler CheckBox2.Click, AddressOf Me.CheckBox2_Click
        RemoveHandler CheckBox3.Click, AddressOf Me.CheckBox3_Click
    End Sub


    Private Sub ToggleButton1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ToggleButton1.Click
        If Globals.ThisAddIn.connected = False Then Exit Sub
        Gallery2.Items.Clear()
        Dim item1 As RibbonDropDownItem = New RibbonDropDownItem()
        ' The result picks the gallery contents: three detail items on success, or a single
        ' message item with the label "Not Found" on failure, which the save button checks later.
        recipientFound = Controller.FindRecipient()
        Gallery2.Visible = True
        If recipientFound = True Then
            Button5.Enabled = True
            ToggleButton1.Checked = True
            item1.Label = "Name: " & Controller.RSModel.DisplayName
            Gallery2.Label = Controller.RSModel.DisplayName
            Gallery2.Items.Add(item1)
            Dim item2 As RibbonDropDownItem = New RibbonDropDownItem()
            ' Only a Descriptor of 1 shows Client; any other value, 0 included, shows Candidate.
            If Controller.RSModel.Descriptor = 1 Then
                item2.Label = "Type: Client"
            Else
                item2.Label = "Type: Candidate"
            End If
            Gallery2.Items.Add(item2)
            Dim item3 As RibbonDropDownItem = New RibbonDropDownItem()
            item3.Label = "Status: " & Controller.RSModel.Status
            Gallery2.Items.Add(item3)
        Else
            ToggleButton1.Checked = False
            Gallery2.Label = "Not Found"
            item1.Label = "Recipient not found in RS Database"
            Gallery2.Items.Add(item1)
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button5.Click
        If Globals.ThisAddIn.connected = False Then Exit Sub
        ' While the label still reads "Details", a lookup runs first, and the save stops if it
        ' finds no recipient.
        If Gallery2.Label = "Details" Then
            ToggleButton1_Click(Me, Nothing)
            If recipientFound = False Then
                Exit Sub
            End If
        End If
        ' Any label other than the literal "Not Found", such as a display name, lets the log go
        ' ahead.
        If Gallery2.Label = "Not Found" Then
            MessageBox.Show("You cannot save a log unless the recipient is in the database")
        Else
            Controller.ContentToLog(CheckBox2.Checked, False)
        End If
    End Sub

    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        ' The other box's handler is detached while its state is set, so the two handlers don't
        ' trigger each other; ticking CheckBox2 clears CheckBox3, and clearing it ticks CheckBox3.
        RemoveHandler CheckBox3.Click, AddressOf Me.CheckBox3_Click
        CheckBox3.Checked = Not CheckBox2.Checked
        AddHandler CheckBox3.Click, AddressOf Me.CheckBox3_Click
    End Sub

    Private Sub CheckBox3_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        RemoveHandler CheckBox2.Click, AddressOf Me.CheckBox2_Click
        CheckBox2.Checked = Not CheckBox3.Checked
        AddHandler CheckBox2.Click, AddressOf Me.CheckBox2_Click
    End Sub

End Class
