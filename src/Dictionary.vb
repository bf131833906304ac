''' <summary>
''' The run-time side of the Dictionary files: a designer save ends a form's InitializeComponent
''' with Telbebex.Resources.Dictionary.ApplyResources(Me).
''' </summary>
Public Class Dictionary

  ''' <summary>
  ''' Shows the texts of the form's Culture, read as a designer load reads them.
  ''' </summary>
  Public Shared Sub ApplyResources(ByVal form As MILocalizableForm)
    Call New MICodeDomSerializer().ApplyResources(form)
  End Sub
End Class
