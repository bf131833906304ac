''' <summary>
''' With no argument, shows SampleForm in its Culture's texts. With "design DIR", does the
''' designer's part: saves SampleForm's texts to DIR through its serializer, prints the generated
''' statements, loads them again and prints the texts shown.
''' </summary>
Module Program

  Sub Main(ByVal args As String())
    If args.Length = 2 AndAlso args(0) = "design" Then
      Design(args(1))
    Else
      Application.Run(New SampleForm())
    End If
  End Sub

  Private Sub Design(ByVal folder As String)
    Dim form As New SampleForm()
    Dim manager As New DesignerSerializationManager()
    manager.Container = New Container()
    manager.Container.Add(form, "SampleForm")
    manager.Container.Add(form.ToolTip1, "ToolTip1")
    manager.Container.Add(form.MainMenu1, "MainMenu1")
    ' Under Mono a menu item's Name does not come from its site, as it does in the designer.
    form.mnuFile.Name = "mnuFile"
    form.mnuOpen.Name = "mnuOpen"
    Directory.CreateDirectory(folder)
    form.ResourcePath = folder

    Using manager.CreateSession()
      Dim serializer As CodeDomSerializer = CType(manager.GetSerializer(GetType(SampleForm), GetType(CodeDomSerializer)), CodeDomSerializer)
      Dim statements As CodeStatementCollection = CType(serializer.Serialize(manager, form), CodeStatementCollection)
      Console.WriteLine("Saved " + Path.Combine(folder, "Dictionary.de.xml") + "; generated code:")
      Dim provider As New Microsoft.VisualBasic.VBCodeProvider()
      For Each statement As CodeStatement In statements
        provider.GenerateCodeFromStatement(statement, Console.Out, Nothing)
      Next

      serializer.Deserialize(manager, New CodeStatementCollection())
    End Using
    Console.WriteLine("Loaded texts:")
    Console.WriteLine("SampleForm: " + form.Text)
    PrintTexts(form, form.ToolTip1)
  End Sub

  Private Sub PrintTexts(ByVal parent As Control, ByVal tip As ToolTip)
    For Each ctl As Control In parent.Controls
      Console.WriteLine(ctl.Name + ": " + ctl.Text + If(tip.GetToolTip(ctl) = "", "", " (tooltip: " + tip.GetToolTip(ctl) + ")"))
      PrintTexts(ctl, tip)
    Next
  End Sub
End Module
