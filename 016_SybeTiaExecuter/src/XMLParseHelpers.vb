' Turns a trimmed string into an object of a given class, by XML deserialization from an in-memory
' stream or by JSON through Newtonsoft.Json.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Module XMLParseHelpers
    Public Function ToStream(ByVal str As String) As Stream
        Dim stream As New MemoryStream()
        Dim streamWriter As New StreamWriter(stream)
        streamWriter.Write(str)
        streamWriter.Flush()
        ' Rewinds the stream so the reader starts at the first written character.
        stream.Position = 0
        Return stream
    End Function

    Public Function ParseXML(Of T As Class)(ByVal str As String) As T
        Dim reader = XmlReader.Create(ToStream(str.Trim()), New XmlReaderSettings() With {
            .ConformanceLevel = ConformanceLevel.Fragment
        })

        Dim serializer As New XmlSerializer(GetType(T))

        Dim objectResult = serializer.Deserialize(reader)
        ' TryCast gives Nothing instead of throwing when the result is not of type T.
        Return TryCast(objectResult, T)
    End Function

    Public Function ParseJSON(Of T As Class)(ByVal str As String) As T
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of T)(str.Trim())
    End Function
End Module
