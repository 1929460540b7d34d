' Stores string settings as one flat JSON object in config.json, resolved against the current
' working directory. ReadConfig reloads the whole file into the shared dictionary on every call.
' WriteConfig and DeleteConfig serialize that same dictionary back over the whole file, so a read
' should come first or keys not yet loaded are lost.
Imports System.IO
Imports Newtonsoft.Json

Public Class JsonConfigHelper
    Private Shared configDic As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Public Shared Function ReadConfig(key As String) As String
        Dim filePath As String = "config.json"
        Dim configText As String

        If Not File.Exists(filePath) Then
            Dim fs As FileStream = File.Create(filePath)
            fs.Close()
        End If

        configText = File.ReadAllText(filePath)
        Try
            ' Malformed JSON falls back to an empty dictionary; an empty file can deserialize to
            ' Nothing, which the check below treats as no keys.
            configDic = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(configText)
        Catch
            configDic = New Dictionary(Of String, String)
        End Try

        If configDic IsNot Nothing AndAlso configDic.ContainsKey(key) Then
            Return configDic(key)
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Sub WriteConfig(key As String, value As String)
        If configDic Is Nothing Then configDic = New Dictionary(Of String, String)
        configDic(key) = value

        Dim content As String = JsonConvert.SerializeObject(configDic)
        Dim filePath As String = "config.json"
        File.WriteAllText(filePath, content)
    End Sub

    Public Shared Sub DeleteConfig(key As String)
        ' The file is rewritten only when the key is present in memory.
        If configDic IsNot Nothing AndAlso configDic.ContainsKey(key) Then
            configDic.Remove(key)

            Dim content As String = JsonConvert.SerializeObject(configDic)
            File.WriteAllText("config.json", content)
        End If
    End Sub
End Class
