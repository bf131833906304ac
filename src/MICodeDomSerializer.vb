Imports System
Imports System.Collections
Imports System.CodeDom
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Resources
Imports System.IO
Imports System.Globalization
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Replaces the default Form serializer so that captions, menu texts and tooltips go to a
''' per-language resx file named by the two-letter language code, for example Dictionary.de.xml.
''' Cultures that share a language share one file. Culture picks the file shown on load, and
''' SaveCulture picks the file written on save.
''' </summary>
Friend Class MICodeDomSerializer
  Inherits CodeDomSerializer

  'File containing the localized names for the controls in selected language.
  Private Const resourcesFileName As String = "Dictionary.{0}.xml"

  'Hashtable which contains the translated names for the components
  Private resourcesTable As Hashtable

  'Specifies the method of deserializing components.
  Public Overloads Overrides Function Deserialize(ByVal manager As IDesignerSerializationManager, ByVal codeObject As Object) As Object
    'Get the default serializer for the parent object i.e. System.Windows.Forms.Form
    Dim baseSerializer As CodeDomSerializer = CType(manager.GetSerializer(GetType(MILocalizableForm).BaseType, GetType(CodeDomSerializer)), CodeDomSerializer)

    ' The base deserializer runs first so that the form and its controls exist before their
    ' texts are replaced below.
    Dim deserialized As Object = baseSerializer.Deserialize(manager, codeObject)

    'Get the parent object
    Dim parent As MILocalizableForm = CType(CType(manager, DesignerSerializationManager).Container.Components(0), MILocalizableForm)

    ApplyResources(parent)

    'return the deserialized object
    Return deserialized
  End Function

  ''' <summary>
  ''' Shows the texts of the form's Culture: on a designer load, and at run time through
  ''' Dictionary.ApplyResources.
  ''' </summary>
  Friend Sub ApplyResources(ByVal parent As MILocalizableForm)
    'if the form has no localized text and the translated texts are shown wit the proper names - 
    'Form1.btnOK.Text => data would display [TRANSLATED]
    If parent.Culture = MILocalizableForm.SupportedCultures.None Then
      ' With no culture selected, the designer shows the texts exactly as stored in the code.
      Return
    End If

    'Get the language
    Dim lang As String = New CultureInfo(parent.Culture).TwoLetterISOLanguageName

    'Get the resource file name
    Dim resPath As String = Path.Combine(parent.ResourcePath, String.Format(resourcesFileName, lang))

    'If there is a resource file name
    If resPath <> String.Empty Then
      ' An empty file is created so that the reader always has something to open. With an empty
      ' table, the form and the other captioned controls show "NOT TRANSLATED".
      If Not File.Exists(resPath) Then
        Dim rw As ResXResourceWriter = New ResXResourceWriter(resPath)
        rw.Generate()
        rw.Close()
      End If

      'open the file where are stored translated texts
      Dim rr As ResXResourceReader = New ResXResourceReader(resPath)

      'initialize hashtable that will help to restore the translated names of the components
      resourcesTable = New Hashtable

      'Add all names from the resource file to the hashtable
      For Each de As DictionaryEntry In rr
        ' If a key appears twice, the last entry wins.
        If Me.resourcesTable.ContainsKey(de.Key) Then
          Me.resourcesTable(de.Key) = de.Value
        Else
          Me.resourcesTable.Add(de.Key, de.Value)
        End If
      Next de

      'close the reader
      rr.Close()

      'retrieve the tooltip component which contains the suggestions
      Dim tt As ToolTip = GetToolTipComponent(parent)

      'Reading the localized names of the controls hosted by the parent
      ReadLocalizedControlCollection(tt, parent)
    End If
  End Sub

  'Specifies the method of serializing components.
  Public Overloads Overrides Function Serialize(ByVal manager As IDesignerSerializationManager, ByVal value As Object) As Object
    'Get the default serializer for the parent object i.e. System.Windows.Forms.Form
    Dim baseSerializer As CodeDomSerializer = CType(manager.GetSerializer(GetType(MILocalizableForm).BaseType, GetType(CodeDomSerializer)), CodeDomSerializer)

    ' The base statements are built first so that the ApplyResources call can be appended after
    ' them and runs after every designed property assignment.
    Dim serialized As Object = baseSerializer.Serialize(manager, value)

    'Get the parent - i.e Form1
    Dim parent As MILocalizableForm = CType(value, MILocalizableForm)

    ' Without a save culture, a file for Culture is written only when none exists, and no
    ' ApplyResources call is generated.
    If parent.SaveCulture = MILocalizableForm.SupportedCultures.None Then
      'if the form has no localized text and the translated texts are shown wit the proper names - Form1.btnOK.Text => data would display [TRANSLATED]
      If parent.Culture <> MILocalizableForm.SupportedCultures.None Then

        'The language
        Dim lang As String = New CultureInfo(parent.Culture).TwoLetterISOLanguageName

        'Get the resource file name
        Dim resPath As String = Path.Combine(parent.ResourcePath, String.Format(resourcesFileName, lang))

        'If the resource does not exist, it should be created
        If Not resPath = String.Empty AndAlso Not File.Exists(resPath) Then

          'Save the translated texts if they are not escaped (UNTRANSLATED)
          Dim rw As New XMLStore(resPath)
          WriteLocalizedControlCollection(GetToolTipComponent(parent), parent, rw)
          rw.Generate()
          rw.Close()
        End If
      End If
      Return serialized
    End If

    ' The call is added only when the base result is a statement collection. The language file
    ' below is written either way.
    If TypeOf serialized Is System.CodeDom.CodeStatementCollection Then
      'Add the call to load the localized resources in all cases
      ' The generated line names the type by its full namespace as a plain string, so renaming
      ' that type must be mirrored here.
      Dim applyResourcesCall As CodeMethodInvokeExpression = New CodeMethodInvokeExpression( _
      New CodeTypeReferenceExpression("Telbebex.Resources.Dictionary"), _
      "ApplyResources", _
       New CodeSnippetExpression("Me") _
      )

      CType(serialized, CodeStatementCollection).Add(New CodeExpressionStatement(applyResourcesCall))
    End If

    'Get the culture for saving the translation
    Dim saveLang As String = New CultureInfo(parent.SaveCulture).TwoLetterISOLanguageName

    'Get the resource file name
    Dim savePath As String = Path.Combine(parent.ResourcePath, String.Format(resourcesFileName, saveLang))

    'If there is a resource file name
    If Not savePath = String.Empty Then

      'Save the translated texts if they are not escaped (UNTRANSLATED)
      Dim rw As New XMLStore(savePath)
      ' XMLStore merges into the existing file. Keys not written in this save keep their stored
      ' values.
      WriteLocalizedControlCollection(GetToolTipComponent(parent), parent, rw)
      rw.Generate()
      rw.Close()
    End If

    'Return the serialized object
    Return serialized
  End Function

  ''' <summary>
  ''' Only the first ToolTip in the container is used. Returns Nothing when the form has none, and
  ''' tooltips are then skipped.
  ''' </summary>
  Private Function GetToolTipComponent(ByRef frm As MILocalizableForm) As ToolTip
    Dim components As IContainer = frm.Container

    If components Is Nothing Then
      ' A running form is not sited: its ToolTip is in the components field that the designer
      ' writes into the form's class.
      Dim field As FieldInfo = frm.GetType().GetField("components", BindingFlags.NonPublic Or BindingFlags.Instance)
      If field IsNot Nothing Then components = CType(field.GetValue(frm), IContainer)
      If components Is Nothing Then Return Nothing
    End If

    For Each obj As Object In components.Components
      If TypeOf obj Is ToolTip Then
        Return CType(obj, ToolTip)
      End If
    Next obj

    'The form has no UI suggestions
    Return Nothing
  End Function

  ''' <summary>
  ''' Only a MainMenu is found, the first one in the container.
  ''' </summary>
  Private Function GetMainMenuComponent(ByRef frm As Form) As MainMenu
    ' A running form is not sited, and its menu is its own.
    If frm.Container Is Nothing Then
      Return frm.Menu
    End If

    For Each obj As Object In frm.Container.Components
      If TypeOf obj Is MainMenu Then
        Return CType(obj, MainMenu)
      End If
    Next obj

    'The form has no MainMenu
    Return Nothing
  End Function

  Private Function GetToolTipName(ByVal tt As ToolTip) As String
    'Get the tooltip component name from the classname
    Return tt.ToString.Split(" "c)(0) 'Returns in the design the tt1 ToolTip
  End Function

  'Method reads all the controls and serialize the tooltip and text - replace text ONLY for non TranslationEscape controls
  Private Sub WriteLocalizedControlCollection(ByVal formToolTip As ToolTip, ByVal parent As Control, ByRef resWriter As XMLStore)

    'If the parent is form, then save the localized Text of the form
    If TypeOf parent Is Form Then
      Dim frm As Form = CType(parent, Form)
      ' Caption keys carry no form prefix, so two forms with a control of the same name share
      ' one entry. For example, btnOK gives "btnOK.Text", while its tooltip key is
      ' "Form1.btnOK.ToolTip".
      resWriter.AddResource(parent.Name + ".Text", parent.Text)

      Dim mainMenu As MainMenu = GetMainMenuComponent(frm)

      If Not mainMenu Is Nothing Then
        WriteMenuItemsCollection(resWriter, mainMenu.MenuItems)
      End If
    End If

    'Scan through each control in the form's control collection for recognized types.
    For Each ctl As Control In parent.Controls
      ' TabPage derives from Panel, so it is excluded here to reach its own branch, which also
      ' saves its caption.
      If TypeOf ctl Is Panel AndAlso Not TypeOf ctl Is TabPage Then
        WriteLocalizedControlCollection(formToolTip, ctl, resWriter)
      ElseIf TypeOf ctl Is GroupBox Then
        WriteLocalizedControlCollection(formToolTip, ctl, resWriter)
        resWriter.AddResource(ctl.Name + ".Text", ctl.Text)
      ElseIf TypeOf ctl Is TabControl Then
        WriteLocalizedControlCollection(formToolTip, ctl, resWriter)
      ElseIf TypeOf ctl Is TabPage Then
        WriteLocalizedControlCollection(formToolTip, ctl, resWriter)
        resWriter.AddResource(ctl.Name + ".Text", ctl.Text)
      ElseIf TypeOf ctl Is TableLayoutPanel Then
        WriteLocalizedControlCollection(formToolTip, ctl, resWriter)
      ElseIf TypeOf ctl Is SplitContainer Then
        WriteLocalizedControlCollection(formToolTip, ctl, resWriter)
      ElseIf TypeOf ctl Is TextBox Then
        ' Blank text boxes are not stored, while the catch-all branch below stores captions even
        ' when they are empty.
        If ctl.Text.Trim() <> String.Empty Then
          resWriter.AddResource(ctl.Name + ".Text", ctl.Text)
        End If
      ElseIf ctl.GetType().Name = "MIComboBox" Then
        'do not save
      ElseIf TypeOf ctl Is ListBox Then
        'do not save - datasource will be set from a list of enumeration?
      ElseIf TypeOf ctl Is ListView Then
        'do not save - datasource will be set from a list
      ElseIf TypeOf ctl Is CheckedListBox Then
        'do not save - datasource will be set from a list
      ElseIf TypeOf ctl Is DataGridView Then
        'do not save - datasource will be set at runtime

      ElseIf TypeOf ctl Is MaskedTextBox Then
        'do not save - will not use as label for other controls
      ElseIf TypeOf ctl Is ToolBar Then
        'do not save - this is thecontainer
      ElseIf TypeOf ctl Is StatusBar Then
        'do not save - this is the container
      ElseIf TypeOf ctl Is TreeView Then
        'save ToolTips - the localized text is dynamically changed
      ElseIf TypeOf ctl Is PictureBox Then
        'save the ToolTips for this control - there is no localized text
      Else 'Save the other controls - considered other controls, not defined in this sample
        ' Labels, buttons, check boxes and any other unlisted control land here.
        resWriter.AddResource(ctl.Name + ".Text", ctl.Text)
      End If

      'if there is a tooltip component
      If Not formToolTip Is Nothing Then

        'serialize the tooltip
        Dim key As String = ctl.FindForm.Name + "." + ctl.Name + ".ToolTip"
        ' GetToolTip gives an empty string when no tooltip is set. Blank tooltips are never
        ' stored.
        Dim value As String = formToolTip.GetToolTip(ctl).Trim

        If value <> String.Empty Then
          resWriter.AddResource(key, value)
        End If
      End If
    Next ctl
  End Sub

  'Method reads all the controls and serialize the tooltip and translated text
  Private Sub ReadLocalizedControlCollection(ByVal formToolTip As ToolTip, ByVal parent As Control)

    'If the parent is form, then save the localized Text of the form
    If TypeOf parent Is Form Then
      Dim frm As Form = CType(parent, Form)

      ' A missing key is made visible instead of keeping the designed caption.
      ReadLocalizedText(parent)

      Dim mainMenu As MainMenu = GetMainMenuComponent(frm)

      If Not mainMenu Is Nothing Then
        LocalizeMenuCollection(mainMenu.MenuItems)
      End If
    End If

    'Scan through each control in the form's control collection for recognized types.
    For Each ctl As Control In parent.Controls

      ' TabPage derives from Panel, so it is excluded here to reach its own branch, which also
      ' loads its caption.
      If TypeOf ctl Is Panel AndAlso Not TypeOf ctl Is TabPage Then
        ReadLocalizedControlCollection(formToolTip, ctl)
      ElseIf TypeOf ctl Is GroupBox Then
        ReadLocalizedControlCollection(formToolTip, ctl)
        ReadLocalizedText(ctl)
      ElseIf TypeOf ctl Is TabControl Then
        ReadLocalizedControlCollection(formToolTip, ctl)
      ElseIf TypeOf ctl Is TabPage Then
        ReadLocalizedControlCollection(formToolTip, ctl)
        ReadLocalizedText(ctl)
      ElseIf TypeOf ctl Is TableLayoutPanel Then
        ReadLocalizedControlCollection(formToolTip, ctl)
      ElseIf TypeOf ctl Is SplitContainer Then
        ReadLocalizedControlCollection(formToolTip, ctl)
      ElseIf TypeOf ctl Is TextBox Then
        ' A text box without an entry keeps its designed text.
        If resourcesTable.Contains(ctl.Name + ".Text") Then
          ctl.Text = resourcesTable(ctl.Name + ".Text").ToString
        End If
      ElseIf ctl.GetType().Name = "MIComboBox" Then
        'do not read
      ElseIf TypeOf ctl Is ListBox Then
        'do not read
      ElseIf TypeOf ctl Is ListView Then
        'do not read
      ElseIf TypeOf ctl Is CheckedListBox Then
        'do not read
      ElseIf TypeOf ctl Is DataGridView Then
        'do not read

      ElseIf TypeOf ctl Is MaskedTextBox Then
        'do not read
      ElseIf TypeOf ctl Is ToolBar Then
        'do not read
      ElseIf TypeOf ctl Is StatusBar Then
        'do not read
      ElseIf TypeOf ctl Is TreeView Then
        'do not read
      ElseIf TypeOf ctl Is PictureBox Then
        'do not read
      Else 'Load the other controls - considered other controls, not defined in this sample
        ReadLocalizedText(ctl)
      End If

      'load the ToolTip texts
      Dim key As String = ctl.FindForm.Name + "." + ctl.Name + ".ToolTip"
      If Not formToolTip Is Nothing Then
        If resourcesTable.Contains(key) Then
          formToolTip.SetToolTip(ctl, resourcesTable(key).ToString)
        Else
          ' A missing key clears the tooltip shown in the designer.
          formToolTip.SetToolTip(ctl, String.Empty)
        End If
      End If
    Next ctl
  End Sub

  'Loads a caption; a missing key gives "NOT TRANSLATED"
  Private Sub ReadLocalizedText(ByVal ctl As Control)
    If resourcesTable.Contains(ctl.Name + ".Text") Then
      ctl.Text = resourcesTable(ctl.Name + ".Text").ToString
    Else
      ctl.Text = "NOT TRANSLATED"
    End If
  End Sub

  ''' <summary>
  ''' Walks submenus recursively. A missing key leaves the menu text unchanged, unlike control
  ''' captions.
  ''' </summary>
  Private Sub LocalizeMenuCollection(ByVal menus As Menu.MenuItemCollection)
    For Each menu As MenuItem In menus
      If resourcesTable.Contains(menu.Name + ".Text") Then
        menu.Text = resourcesTable(menu.Name + ".Text").ToString
      End If

      LocalizeMenuCollection(menu.MenuItems)
    Next menu
  End Sub

  Private Sub WriteMenuItemsCollection(ByRef resWriter As XMLStore, ByVal menus As Menu.MenuItemCollection)
    For Each menu As MenuItem In menus
      ' Every item is written, including empty texts, keyed by item name only.
      resWriter.AddResource(menu.Name + ".Text", menu.Text)
      WriteMenuItemsCollection(resWriter, menu.MenuItems)
    Next menu
  End Sub

End Class

Public Class ResourceSizeConverter
  Inherits TypeConverter

  ''' <summary>
  ''' Parses "width,height". "120,45" gives Size(120, 45), and "12.5,3" gives Size(12, 3) because
  ''' CInt rounds half to even. Parts after the second comma are ignored. IsNumeric and CDbl
  ''' follow the current culture. Unparsable strings return Nothing instead of throwing.
  ''' </summary>
  Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal src As Object) As Object
    If Not (TypeOf src Is String) Then
      Return MyBase.ConvertFrom(context, culture, src)
    End If

    If CStr(src).Contains(",") AndAlso IsNumeric(CStr(src).Split(","c)(0)) AndAlso IsNumeric(CStr(src).Split(","c)(1)) Then
      Return New Size(CInt(CDbl(CStr(src).Split(","c)(0))), CInt(CDbl(CStr(src).Split(","c)(1))))
    End If

    Return Nothing
  End Function
End Class

Public Class ResourceLocationConverter
  Inherits TypeConverter

  ''' <summary>
  ''' Same parsing as ResourceSizeConverter, giving a Point. "10,20" gives Point(10, 20).
  ''' </summary>
  Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal src As Object) As Object
    If Not (TypeOf src Is String) Then
      Return MyBase.ConvertFrom(context, culture, src)
    End If

    If CStr(src).Contains(",") AndAlso IsNumeric(CStr(src).Split(","c)(0)) AndAlso IsNumeric(CStr(src).Split(","c)(1)) Then
      Return New Point(CInt(CDbl(CStr(src).Split(","c)(0))), CInt(CDbl(CStr(src).Split(","c)(1))))
    End If

    Return Nothing
  End Function
End Class

Public Class XMLStore

  ''' <summary>
  ''' Starts empty, so a new file gets only the keys added in this save.
  ''' </summary>
  Private nodes As New Hashtable
  Private rw As ResXResourceWriter

  ''' <summary>
  ''' With Nothing as the name, the writer is never created, so Generate and Close need a real
  ''' file name.
  ''' </summary>
  Public Sub New(ByVal fileName As String)
    If fileName Is Nothing Then
      Return
    End If

    If File.Exists(fileName) Then
      nodes = New Hashtable

      Using rr As ResXResourceReader = New ResXResourceReader(fileName)
        For Each n As DictionaryEntry In rr
          If nodes.ContainsKey(n.Key) Then
            nodes(n.Key) = n.Value
          Else
            nodes.Add(n.Key, n.Value)
          End If
        Next n
      End Using
    End If

    rw = New ResXResourceWriter(fileName)
  End Sub

  ''' <summary>
  ''' The last value added for a key wins over both earlier calls and the stored value.
  ''' </summary>
  Public Overloads Sub AddResource(ByVal key As String, ByVal value As String)
    If nodes.ContainsKey(key) Then
      nodes.Item(key) = value
    Else
      nodes.Add(key, value)
    End If
  End Sub

  Public Overloads Sub AddResource(ByVal key As String, ByVal value As Object)
    If nodes.ContainsKey(key) Then
      nodes.Item(key) = value
    Else
      nodes.Add(key, value)
    End If
  End Sub

  ''' <summary>
  ''' Entries come out in hashtable order, so the order in the file can change between saves.
  ''' Close must follow Generate.
  ''' </summary>
  Public Sub Generate()
    Dim en As IDictionaryEnumerator = nodes.GetEnumerator()

    While en.MoveNext()
      Dim de As DictionaryEntry = en.Current
      rw.AddResource(de.Key.ToString(), de.Value)
    End While

    rw.Generate()
  End Sub

  Public Sub Close()
    rw.Close()
  End Sub
End Class
