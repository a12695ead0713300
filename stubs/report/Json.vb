' Stand-in for the report library's JSON reader (jp.co.systembase.json): hands the parsing to the
' framework's JavaScriptSerializer.
Imports System.IO
Imports System.Web.Script.Serialization

Namespace jp.co.systembase.json
    Public Class Json
        ''' <summary>Reads a UTF-8 JSON file into dictionaries and arrays.</summary>
        Public Shared Function Read(path As String) As Object
            Return New JavaScriptSerializer().DeserializeObject(File.ReadAllText(path, Text.Encoding.UTF8))
        End Function
    End Class
End Namespace
