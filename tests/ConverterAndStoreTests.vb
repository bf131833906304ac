''' <summary>
''' Checks two helpers on their own. The size and location converters turn an "x,y" string into a
''' Size or Point, and give Nothing for a lone number or a part that is not a number. XMLStore keeps
''' the entries already in the file, and the last AddResource for a key wins.
''' </summary>
Public Class ConverterAndStoreTests
  <Fact>
  Public Sub ConvertersParseCommaPairsAndGiveNothingOtherwise()
    Assert.Equal(New Size(120, 45), New ResourceSizeConverter().ConvertFrom("120,45"))
    Assert.Equal(New Point(10, 20), New ResourceLocationConverter().ConvertFrom("10,20"))
    Assert.Null(New ResourceSizeConverter().ConvertFrom("120"))
    Assert.Null(New ResourceLocationConverter().ConvertFrom("x,20"))
  End Sub

  <Fact>
  Public Sub XMLStoreMergesIntoTheFileAndTheLastValueWins()
    Dim fileName As String = Path.GetTempFileName()
    SerializerTests.WriteFile(fileName, "a", "stored", "b", "stored")

    Dim store As New XMLStore(fileName)
    store.AddResource("b", "first")
    store.AddResource("b", "last")
    store.Generate()
    store.Close()

    Dim saved As Hashtable = SerializerTests.ReadFile(fileName)
    Assert.Equal({"stored", "last"}, {saved("a"), saved("b")})
  End Sub
End Class
