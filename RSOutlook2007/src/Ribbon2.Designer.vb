Partial Class Ribbon2
    Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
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
        Dim RibbonDropDownItemImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = New Microsoft.Office.Tools.Ribbon.RibbonDropDownItem
        Me.Tab1 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Tab2 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Group2 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.ToggleButton1 = New Microsoft.Office.Tools.Ribbon.RibbonToggleButton
        Me.Gallery2 = New Microsoft.Office.Tools.Ribbon.RibbonGallery
        Me.Group4 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.Button5 = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.CheckBox2 = New Microsoft.Office.Tools.Ribbon.RibbonCheckBox
        Me.CheckBox3 = New Microsoft.Office.Tools.Ribbon.RibbonCheckBox
        Me.Tab1.SuspendLayout()
        Me.Tab2.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group4.SuspendLayout()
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
        Me.Tab2.Groups.Add(Me.Group2)
        Me.Tab2.Groups.Add(Me.Group4)
        Me.Tab2.Label = "Recruit Studio"
        Me.Tab2.Name = "Tab2"
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.ToggleButton1)
        Me.Group2.Items.Add(Me.Gallery2)
        Me.Group2.Label = "Database Lookup"
        Me.Group2.Name = "Group2"
        '
        'ToggleButton1
        '
        Me.ToggleButton1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ToggleButton1.Image = Global.RSOutlook2007.My.Resources.Resources.database_searc_32x32
        Me.ToggleButton1.Label = "Find Recipient"
        Me.ToggleButton1.Name = "ToggleButton1"
        Me.ToggleButton1.ShowImage = True
        '
        'Gallery2
        '
        Me.Gallery2.ColumnCount = 1
        Me.Gallery2.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Gallery2.Image = Global.RSOutlook2007.My.Resources.Resources.contact_32x32
        RibbonDropDownItemImpl2.Label = "Please click Find Sender to lookup details."
        Me.Gallery2.Items.Add(RibbonDropDownItemImpl2)
        Me.Gallery2.Label = "Details"
        Me.Gallery2.Name = "Gallery2"
        Me.Gallery2.ShowImage = True
        Me.Gallery2.Visible = False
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
        Me.Button5.Image = Global.RSOutlook2007.My.Resources.Resources.email_forward_32x32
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
        'Ribbon2
        '
        Me.Name = "Ribbon2"
        Me.RibbonType = "Microsoft.Outlook.Mail.Compose"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.Tab2)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Tab2.ResumeLayout(False)
        Me.Tab2.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group4.ResumeLayout(False)
        Me.Group4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Tab2 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ToggleButton1 As Microsoft.Office.Tools.Ribbon.RibbonToggleButton
    Friend WithEvents Gallery2 As Microsoft.Office.Tools.Ribbon.RibbonGallery
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button5 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents CheckBox2 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents CheckBox3 As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
End Class
