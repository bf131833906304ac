''' <summary>
''' Checks the run-time path. RuntimeForm ends InitializeComponent with ApplyResources, so once it
''' is constructed its title, button text and tooltip come from Dictionary.fr.xml instead of its own
''' literals. The folder is relative to the working directory and is deleted even if the assertion
''' fails.
''' </summary>
Public Class RuntimeTests
  <Fact>
  Public Sub ApplyResourcesInInitializeComponentShowsTheCultureTexts()
    Directory.CreateDirectory("RuntimeFormLang")
    Try
      ' The keys follow the save format: control name plus property, with tooltips prefixed by the
      ' form's name.
      SerializerTests.WriteFile(Path.Combine("RuntimeFormLang", "Dictionary.fr.xml"),
                                "RuntimeForm.Text", "Titre", "btnOK.Text", "D'accord", "RuntimeForm.btnOK.ToolTip", "Appuyer")

      Using form As New RuntimeForm()
        Assert.Equal({"Titre", "D'accord", "Appuyer"}, {form.Text, form.btnOK.Text, form.toolTip1.GetToolTip(form.btnOK)})
      End Using
    Finally
      Directory.Delete("RuntimeFormLang", True)
    End Try
  End Sub
End Class

''' <summary>
''' A form as the Windows Forms designer writes it after a save with a SaveCulture.
''' </summary>
Public Class RuntimeForm
  Inherits MILocalizableForm

  Private components As System.ComponentModel.IContainer
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents toolTip1 As System.Windows.Forms.ToolTip

  Public Sub New()
    InitializeComponent()
  End Sub

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.SuspendLayout()
    '
    'btnOK
    '
    Me.btnOK.Location = New System.Drawing.Point(12, 12)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Text = "OK"
    Me.toolTip1.SetToolTip(Me.btnOK, "Press")
    '
    'RuntimeForm
    '
    Me.Controls.Add(Me.btnOK)
    Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.French
    Me.Name = "RuntimeForm"
    Me.ResourcePath = "RuntimeFormLang"
    Me.Text = "Form"
    Me.ResumeLayout(False)
    Telbebex.Resources.Dictionary.ApplyResources(Me)
  End Sub
End Class
