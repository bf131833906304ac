Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Windows.Forms

''' <summary>
''' The base form of designed forms whose texts are kept in the Dictionary files. Its serializer,
''' MICodeDomSerializer, saves and loads them in the designer.
''' </summary>
<DesignerSerializer(GetType(MICodeDomSerializer), GetType(CodeDomSerializer))> _
Public Class MILocalizableForm
  Inherits Form

  ''' <summary>
  ''' The cultures whose texts can be shown and saved; each value is the culture's LCID. Cultures
  ''' of one language share one file.
  ''' </summary>
  Public Enum SupportedCultures
    None = 0
    EnglishUS = 1033
    EnglishGB = 2057
    German = 1031
    French = 1036
  End Enum

  'The culture whose texts are shown
  Public Property Culture As SupportedCultures = SupportedCultures.None

  'The culture whose file a designer save writes
  Public Property SaveCulture As SupportedCultures = SupportedCultures.None

  'The folder of the Dictionary files
  Public Property ResourcePath As String = String.Empty
End Class
