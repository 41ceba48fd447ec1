' Saves a ClientDataClass to a file as indented JSON using Json.NET and reads it back, replacing
' the file's contents on each save.
Imports Newtonsoft.Json

Public Class ClientAccessClass
    Public Sub Serialize(data As ClientDataClass, fileName As String)
        System.IO.File.WriteAllText(fileName, JsonConvert.SerializeObject(data, Formatting.Indented))
    End Sub
    Public Function Deserialize(fileName As String) As ClientDataClass
        Return JsonConvert.DeserializeObject(System.IO.File.ReadAllText(fileName), GetType(ClientDataClass))
    End Function
End Class
