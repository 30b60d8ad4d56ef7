' Saves an object to an XML file, overwriting any existing one, and reads it back through
' XmlSerializer with the caller-supplied Type. Both methods catch every exception and report
' failure only through their return value: False or Nothing.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml

Public Class ObjXmlSerializer
    Public Shared Function Write(ByVal Obj As Object, ByVal fileName As String, _
       ByVal type As Type) As Boolean
        Try
            Dim xmlSer As New XmlSerializer(type)
            Using fs As New FileStream(fileName, FileMode.Create)
                xmlSer.Serialize(fs, Obj)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

 Public Shared Function Read(ByVal fileName As String, ByVal type As Type) As Object
        Try
            Dim xmlDoc As New XmlDocument
            ' External references such as DTDs are not fetched while the file loads.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.PreserveWhitespace = True
            xmlDoc.Load(fileName)
            Dim xmlN As _
               New XmlNodeReader(xmlDoc.DocumentElement)
            Dim xmlS As New XmlSerializer(type)
            ' Deserializes from the loaded root element, so a missing file and a type mismatch
            ' both end as Nothing.
            Return xmlS.Deserialize(xmlN)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
