' WinForms under Mono is not safe to use from several threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does the designer's part: a DesignerSerializationManager whose Container holds the form, its
''' ToolTip and its MainMenu, and the serializer that the manager gives for the form's type.
''' </summary>
Public Class SerializerTests
  ''' <summary>
  ''' xUnit gives each test its own instance, so each test gets a fresh temporary folder, form and
  ''' controls, and ResourcePath points the serializer at this folder.
  ''' </summary>
  Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
  ''' <summary>
  ''' F1 is the prefix of the form's own keys, as in F1.Text and F1.btnOK.ToolTip.
  ''' </summary>
  Private ReadOnly form As New MILocalizableForm With {.Name = "F1", .Text = "Form", .ResourcePath = folder}
  Private ReadOnly tip As New ToolTip()
  Private ReadOnly btnOK As New Button With {.Name = "btnOK", .Text = "OK"}
  Private ReadOnly lblName As New Label With {.Name = "lblName", .Text = "Name:"}
  Private ReadOnly txtName As New TextBox With {.Name = "txtName", .Text = "Your name"}
  Private ReadOnly grpOptions As New GroupBox With {.Name = "grpOptions", .Text = "Options"}
  Private ReadOnly tabMain As New TabPage With {.Name = "tabMain", .Text = "Main"}
  Private ReadOnly mnuFile As New MenuItem("File") With {.Name = "mnuFile"}
  Private ReadOnly mnuOpen As New MenuItem("Open") With {.Name = "mnuOpen"}
  Private ReadOnly manager As New DesignerSerializationManager()

  ''' <summary>
  ''' Nests btnOK in a group box and puts the label and text box in a tab page. txtBlank, with a
  ''' single space, and the empty list box are there to be left out of the save. The container sites
  ''' the form, tooltip and menu by name so the serializer can find them.
  ''' </summary>
  Public Sub New()
    Directory.CreateDirectory(folder)
    grpOptions.Controls.Add(btnOK)
    Dim tabs As New TabControl With {.Name = "tabs"}
    tabs.TabPages.Add(tabMain)
    tabMain.Controls.AddRange({lblName, txtName})
    form.Controls.AddRange({grpOptions, tabs, New TextBox With {.Name = "txtBlank", .Text = " "}, New ListBox With {.Name = "lstItems"}})
    tip.SetToolTip(btnOK, "Press")
    tip.SetToolTip(txtName, "Type it")
    mnuFile.MenuItems.Add(mnuOpen)
    Dim mainMenu As New MainMenu({mnuFile})
    manager.Container = New Container()
    manager.Container.Add(form, "F1")
    manager.Container.Add(tip, "toolTip1")
    manager.Container.Add(mainMenu, "mainMenu1")
  End Sub

  ''' <summary>
  ''' The manager picks the serializer from the DesignerSerializer attribute on MILocalizableForm,
  ''' so this is its MICodeDomSerializer.
  ''' </summary>
  Private Function Serializer() As CodeDomSerializer
    Return CType(manager.GetSerializer(form.GetType(), GetType(CodeDomSerializer)), CodeDomSerializer)
  End Function

  Private Function Save() As CodeStatementCollection
    Using manager.CreateSession()
      Return CType(Serializer().Serialize(manager, form), CodeStatementCollection)
    End Using
  End Function

  ''' <summary>
  ''' Passes no statements, since the tests expect the texts to come only from the Dictionary file
  ''' of Culture.
  ''' </summary>
  Private Sub Load()
    Using manager.CreateSession()
      Serializer().Deserialize(manager, New CodeStatementCollection())
    End Using
  End Sub

  ''' <summary>
  ''' Cultures of one language share a file, so EnglishGB saves to the en file.
  ''' </summary>
  Private Function FileName(ByVal lang As String) As String
    Return Path.Combine(folder, "Dictionary." + lang + ".xml")
  End Function

  ''' <summary>
  ''' Entries alternate key and value, and an odd count makes entries(i + 1) run past the end.
  ''' </summary>
  Friend Shared Sub WriteFile(ByVal fileName As String, ByVal ParamArray entries As String())
    Using writer As New ResXResourceWriter(fileName)
      For i As Integer = 0 To entries.Length - 1 Step 2
        writer.AddResource(entries(i), entries(i + 1))
      Next
    End Using
  End Sub

  ''' <summary>
  ''' Entries with the same key collapse to the last one read.
  ''' </summary>
  Friend Shared Function ReadFile(ByVal fileName As String) As Hashtable
    Dim table As New Hashtable()
    Using reader As New ResXResourceReader(fileName)
      For Each entry As DictionaryEntry In reader
        table(entry.Key) = entry.Value
      Next
    End Using
    Return table
  End Function

  ''' <summary>
  ''' Renders one statement as Visual Basic text, trimmed, so the tests can compare plain strings.
  ''' </summary>
  Private Shared Function Code(ByVal statement As CodeStatement) As String
    Dim writer As New StringWriter()
    Call New Microsoft.VisualBasic.VBCodeProvider().GenerateCodeFromStatement(statement, writer, Nothing)
    Return writer.ToString().Trim()
  End Function

  <Fact>
  Public Sub SaveWithSaveCultureMergesTheTextsIntoItsLanguageFileAndCallsApplyResources()
    ' The en file starts with a stale btnOK text and an entry for a control the form lacks; the
    ' save must overwrite the first and keep the second.
    WriteFile(FileName("en"), "lblOld.Text", "Kept", "btnOK.Text", "Stale")
    form.SaveCulture = MILocalizableForm.SupportedCultures.EnglishGB

    Dim statements As CodeStatementCollection = Save()

    Assert.Equal("Telbebex.Resources.Dictionary.ApplyResources(Me)", Code(statements(statements.Count - 1)))
    Dim saved As Hashtable = ReadFile(FileName("en"))
    Assert.Equal("Form", saved("F1.Text"))
    Assert.Equal("OK", saved("btnOK.Text"))
    Assert.Equal("Options", saved("grpOptions.Text"))
    Assert.Equal("Main", saved("tabMain.Text"))
    Assert.Equal("Name:", saved("lblName.Text"))
    Assert.Equal("Your name", saved("txtName.Text"))
    Assert.Equal("File", saved("mnuFile.Text"))
    Assert.Equal("Open", saved("mnuOpen.Text"))
    Assert.Equal("Press", saved("F1.btnOK.ToolTip"))
    Assert.Equal("Kept", saved("lblOld.Text"))
    Assert.False(saved.ContainsKey("txtBlank.Text"))
    Assert.False(saved.ContainsKey("lstItems.Text"))
  End Sub

  <Fact>
  Public Sub SaveWithOnlyCultureWritesItsFileWhenMissingAndAddsNoCall()
    ' Culture is set, but SaveCulture stays None.
    form.Culture = MILocalizableForm.SupportedCultures.German

    Dim statements As CodeStatementCollection = Save()
    ' The second save, after a text change, must not touch the German file, which already exists
    ' from the first save.
    btnOK.Text = "Changed"
    Save()

    Assert.DoesNotContain(statements.Cast(Of CodeStatement)(), Function(s) Code(s).Contains("ApplyResources"))
    Assert.Equal("OK", ReadFile(FileName("de"))("btnOK.Text"))
  End Sub

  <Fact>
  Public Sub LoadShowsTheCultureTextsAndTheNextSaveKeepsThem()
    ' lblName, txtName, mnuOpen and txtName's tooltip have no German entry.
    WriteFile(FileName("de"), "F1.Text", "Titel", "btnOK.Text", "Gut", "grpOptions.Text", "Optionen", "tabMain.Text", "Haupt",
              "mnuFile.Text", "Datei", "F1.btnOK.ToolTip", "Drücken")
    ' With Culture still None, a load changes nothing.
    Load()
    Assert.Equal("Form", form.Text)

    form.Culture = MILocalizableForm.SupportedCultures.German
    Load()

    ' For a missing entry, the test expects NOT TRANSLATED on the label, but the text box and menu
    ' item keep their texts and the tooltip is cleared.
    Assert.Equal({"Titel", "Gut", "Optionen", "Haupt", "NOT TRANSLATED", "Your name"},
                 {form.Text, btnOK.Text, grpOptions.Text, tabMain.Text, lblName.Text, txtName.Text})
    Assert.Equal({"Drücken", ""}, {tip.GetToolTip(btnOK), tip.GetToolTip(txtName)})
    Assert.Equal({"Datei", "Open"}, {mnuFile.Text, mnuOpen.Text})

    ' Saving back must write the loaded German texts, not the designer defaults.
    form.SaveCulture = MILocalizableForm.SupportedCultures.German
    Save()
    Dim saved As Hashtable = ReadFile(FileName("de"))
    Assert.Equal({"Optionen", "Haupt"}, {saved("grpOptions.Text"), saved("tabMain.Text")})
  End Sub
End Class
