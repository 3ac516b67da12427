Imports System.Collections.Specialized
Imports System.IO
Imports System.Net

Namespace HelpersAutoprov.ACS
    Public Enum EventCodes
        None = 0
        Polling = 1
    End Enum

    ''' <summary>A parameter that the ACS server answered; errors come as FaultCode/FaultString or Error.</summary>
    Public Class ACSParam
        Public Property Name As String
        Public Property Value As String
    End Class

    Public Module ACSServer
        ''' <summary>
        ''' Asks the scheme's ACS server for a user's parameters: POST of scheme, licid, lcid, username,
        ''' password and event to acsServer, answered by "name=value" lines. A failed request gives one
        ''' parameter "Error". With logToFile, request and answer are appended to acs_yyyyMMdd.log in logFolder.
        ''' </summary>
        Public Function RequestParams(acsServer As String, schemeGUID As String, licid As String, lcid As Integer, username As String, password As String,
                                      eventCode As EventCodes, logToFile As Boolean, logToDb As Boolean, logFolder As String) As ArrayList
            Dim result As New ArrayList
            Dim answer As String
            Try
                Using client As New WebClient
                    Dim form As New NameValueCollection From {{"scheme", schemeGUID}, {"licid", licid}, {"lcid", CStr(lcid)}, {"username", username}, {"password", password}, {"event", eventCode.ToString()}}
                    answer = Text.Encoding.UTF8.GetString(client.UploadValues(acsServer, form))
                End Using
                For Each p As Params.STRUCT_PARAM In Params.GetParamsArray(answer.Replace(vbCr, ""), vbLf)
                    result.Add(New ACSParam With {.Name = p.paramName, .Value = p.paramValue})
                Next
            Catch ex As WebException
                answer = ex.Message
                result.Add(New ACSParam With {.Name = "Error", .Value = ex.Message})
            End Try
            If logToFile Then
                Directory.CreateDirectory(logFolder)
                File.AppendAllText(Path.Combine(logFolder, String.Format("acs_{0:yyyyMMdd}.log", Now)),
                                   String.Format("{0:yyyy-MM-dd HH:mm:ss}{1}{2}{1}{3}{1}{4}{1}{5}{6}", Now, vbTab, acsServer, schemeGUID, licid, answer.Replace(vbLf, " "), Environment.NewLine))
            End If
            Return result
        End Function
    End Module
End Namespace
