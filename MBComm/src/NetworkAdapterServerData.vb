Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.Text
Imports System.Diagnostics

Public Class NetworkAdapterServerData

    Private address As String
    Private port As String

    Public Sub New ()
        GetDataFromServer("http://config.example/MB_Tutor_test/MB-Comm/serverInfo.json")
    End Sub

    Private Sub GetDataFromServer(ByVal serverAddress As String)
        Trace.WriteLine(String.Format("getDataFromServer({0})",serverAddress))

        Dim webClient As WebClient = New WebClient()
        webClient.Encoding = Encoding.UTF8

        Dim rawJSON as String
        Try
            ' This call blocks, so constructing the object waits on the network.
            rawJSON = webClient.DownloadString(serverAddress)
        Catch ex As Exception
            Trace.WriteLine("NetworkAdapterServerData getDataFromServer ex= " & ex.Message)
            address = "127.0.0.1"
            port = "1944"
            Return
        Finally
            ' Finally also runs after the Return in Catch, so the client is disposed on both
            ' paths.
            webClient.Dispose()
        End Try
        ' Each lookup deserializes the whole document again.
        address = GetStringFromJSON("server_address", rawJSON)
        port = GetStringFromJSON("mbcomm_port", rawJSON)

        Trace.WriteLine(String.Format("address= {0}", address))
        Trace.WriteLine(String.Format("port= {0}", port))
    End Sub

    Private Function GetStringFromJSON(ByVal key As String, ByVal rawJson As String) As String
        Dim value As String = ""
        Try
            Dim jss As New JavaScriptSerializer()
            Dim dict As Dictionary(Of String, String) = jss.Deserialize(Of Dictionary(Of String, String))(rawJson)
            ' A missing key throws here and is caught below, so the caller gets "" rather than an
            ' exception.
            value = dict(key)
        Catch ex As Exception
            Trace.WriteLine("NetworkAdapterServerData getStringFromJSON ex= " & ex.Message)
            Return ""
        End Try
        GetStringFromJSON = value
    End Function

    Public Function GetServerAddress() As String
        Return address
    End Function

    Public Function GetServerPort() As String
        Return port
    End Function
End Class
