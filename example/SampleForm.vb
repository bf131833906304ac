''' <summary>
''' A form as the Windows Forms designer writes it after a save with SaveCulture German.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SampleForm
  Inherits Telbebex.Resources.MILocalizableForm

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' When Dispose runs from a finalizer, disposing is False and the components container that
    ' holds MainMenu1 and ToolTip1 is left alone.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
    Me.mnuFile = New System.Windows.Forms.MenuItem()
    Me.mnuOpen = New System.Windows.Forms.MenuItem()
    Me.grpDetails = New System.Windows.Forms.GroupBox()
    Me.lblName = New System.Windows.Forms.Label()
    Me.txtName = New System.Windows.Forms.TextBox()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.tabControl1 = New System.Windows.Forms.TabControl()
    Me.tabGeneral = New System.Windows.Forms.TabPage()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.grpDetails.SuspendLayout()
    Me.tabControl1.SuspendLayout()
    Me.SuspendLayout()
    '
    'MainMenu1
    '
    Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile})
    '
    'mnuFile
    '
    Me.mnuFile.Index = 0
    Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen})
    Me.mnuFile.Text = "File"
    '
    'mnuOpen
    '
    Me.mnuOpen.Index = 0
    Me.mnuOpen.Text = "Open"
    '
    'grpDetails
    '
    Me.grpDetails.Controls.Add(Me.lblName)
    Me.grpDetails.Controls.Add(Me.txtName)
    Me.grpDetails.Controls.Add(Me.btnOK)
    Me.grpDetails.Location = New System.Drawing.Point(12, 12)
    Me.grpDetails.Name = "grpDetails"
    Me.grpDetails.Size = New System.Drawing.Size(360, 60)
    Me.grpDetails.TabIndex = 0
    Me.grpDetails.TabStop = False
    Me.grpDetails.Text = "Details"
    '
    'lblName
    '
    Me.lblName.Location = New System.Drawing.Point(10, 25)
    Me.lblName.Name = "lblName"
    Me.lblName.Size = New System.Drawing.Size(60, 20)
    Me.lblName.TabIndex = 0
    Me.lblName.Text = "Name:"
    '
    'txtName
    '
    Me.txtName.Location = New System.Drawing.Point(75, 22)
    Me.txtName.Name = "txtName"
    Me.txtName.Size = New System.Drawing.Size(180, 20)
    Me.txtName.TabIndex = 1
    Me.txtName.Text = "Your name"
    '
    'btnOK
    '
    Me.btnOK.Location = New System.Drawing.Point(265, 20)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(85, 25)
    Me.btnOK.TabIndex = 2
    Me.btnOK.Text = "OK"
    Me.ToolTip1.SetToolTip(Me.btnOK, "Accepts the name")
    '
    'tabControl1
    '
    Me.tabControl1.Controls.Add(Me.tabGeneral)
    Me.tabControl1.Location = New System.Drawing.Point(12, 80)
    Me.tabControl1.Name = "tabControl1"
    Me.tabControl1.SelectedIndex = 0
    Me.tabControl1.Size = New System.Drawing.Size(360, 100)
    Me.tabControl1.TabIndex = 1
    '
    'tabGeneral
    '
    Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
    Me.tabGeneral.Name = "tabGeneral"
    Me.tabGeneral.Size = New System.Drawing.Size(352, 74)
    Me.tabGeneral.TabIndex = 0
    Me.tabGeneral.Text = "General"
    '
    'SampleForm
    '
    Me.ClientSize = New System.Drawing.Size(384, 192)
    Me.Controls.Add(Me.grpDetails)
    Me.Controls.Add(Me.tabControl1)
    Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.German
    Me.Menu = Me.MainMenu1
    Me.Name = "SampleForm"
    Me.ResourcePath = "lang"
    Me.SaveCulture = Telbebex.Resources.MILocalizableForm.SupportedCultures.German
    Me.Text = "Sample"
    Me.grpDetails.ResumeLayout(False)
    Me.grpDetails.PerformLayout()
    Me.tabControl1.ResumeLayout(False)
    Me.ResumeLayout(False)
    Telbebex.Resources.Dictionary.ApplyResources(Me)
  End Sub

  ''' <summary>
  ''' These Friend fields let Program reach ToolTip1, MainMenu1, mnuFile and mnuOpen, so it can site
  ''' them in a designer container and name the menu items.
  ''' </summary>
  Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
  Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
  Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
  Friend WithEvents grpDetails As System.Windows.Forms.GroupBox
  Friend WithEvents lblName As System.Windows.Forms.Label
  Friend WithEvents txtName As System.Windows.Forms.TextBox
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents tabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
  Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

  ''' <summary>
  ''' InitializeComponent ends with ApplyResources, so the texts shown are those of Culture, read
  ''' from the ResourcePath folder.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub
End Class
