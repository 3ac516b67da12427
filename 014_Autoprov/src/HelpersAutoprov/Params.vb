Imports System.Text

Namespace HelpersAutoprov.Params
    ''' <summary>Separator of a parameter list: "|" for the phone's list, ";" for a cleaned NinjaParams text.</summary>
    Public Enum paramsListDelimiter
        Pipe = 0
        Semicolon = 1
    End Enum

    ''' <summary>Parameters that the server licence can switch off in the phone's list.</summary>
    Public Enum Parameter
        UPDATES_ENABLED
        OVERWRITE_PHONEURL
        OVERWRITE_AUTOPROVURL
        PROXY4CALLS_ACTIVATE
        TIMESERVER_ENABLED
        TURNSERVER_ENABLED
        AUTOPROVPARAM_ENABLED
        TIMERPARAM_ENABLED
    End Enum

    Public Structure STRUCT_PARAM
        Public paramName As String
        Public paramValue As String
    End Structure

    ''' <summary>Lists of "name=value" items; names compare without case, a value may hold "=" and "::".</summary>
    Public Module ParamLists
        Private ReadOnly parameterPaths As String() = {"\Updates\Enabled", "\AutoProvisioning\OverwritePhoneURL", "\AutoProvisioning\OverwriteAutoProvURL",
                                                       "\Proxy4Calls\Activate", "\TimeServer\Enabled", "\TurnServer\Enabled",
                                                       "\AutoProvisioning\ParamEnabled", "\AutoProvisioning\TimerEnabled"}

        Private Function Separator(delimiter As paramsListDelimiter) As String
            Return If(delimiter = paramsListDelimiter.Semicolon, ";", "|")
        End Function

        Public Function GetParamsArray(params As String, delimiter As String) As ArrayList
            Dim result As New ArrayList
            For Each item As String In Split(If(params, ""), delimiter)
                If item > "" Then
                    Dim i As Integer = item.IndexOf("="c)
                    result.Add(New STRUCT_PARAM With {.paramName = If(i < 0, item, item.Substring(0, i)), .paramValue = If(i < 0, "", item.Substring(i + 1))})
                End If
            Next
            Return result
        End Function

        Public Function GetParamValue(params As String, name As String, delimiter As paramsListDelimiter) As String
            For Each p As STRUCT_PARAM In GetParamsArray(params, Separator(delimiter))
                If String.Equals(p.paramName, name, StringComparison.OrdinalIgnoreCase) Then Return p.paramValue
            Next
            Return ""
        End Function

        ''' <summary>Sets the value of the parameter name in the list, or adds it when forceAdd is set.</summary>
        Public Sub SetParamValue(params As StringBuilder, name As String, value As String, forceAdd As Boolean, delimiter As paramsListDelimiter)
            Dim sep As String = Separator(delimiter)
            Dim items As ArrayList = GetParamsArray(params.ToString(), sep)
            Dim found As Boolean = False
            params.Clear()
            For Each p As STRUCT_PARAM In items
                If String.Equals(p.paramName, name, StringComparison.OrdinalIgnoreCase) Then p.paramValue = value : found = True
                params.Append(If(params.Length > 0, sep, "")).Append(p.paramName).Append("=").Append(p.paramValue)
            Next
            If forceAdd And Not found Then params.Append(If(params.Length > 0, sep, "")).Append(name).Append("=").Append(value)
        End Sub

        ''' <summary>The phone's list with all "\SkipList" entries joined by "::" into one entry, placed first.</summary>
        Public Function ReorderAndConcatSkipList(params As String) As String
            Dim items As ArrayList = GetParamsArray(params, "|")
            Dim isSkip = Function(p As STRUCT_PARAM) String.Equals(p.paramName, "\SkipList", StringComparison.OrdinalIgnoreCase)
            Dim skipList As String = String.Join("::", items.Cast(Of STRUCT_PARAM).Where(isSkip).Select(Function(p) p.paramValue).Where(Function(v) v > ""))
            Dim others = items.Cast(Of STRUCT_PARAM).Where(Function(p) Not isSkip(p)).Select(Function(p) p.paramName & "=" & p.paramValue)
            Return String.Join("|", {"\SkipList=" & skipList}.Concat(others))
        End Function

        ''' <summary>The phone's parameter path of p, or with asPath False its name as the server licence lists it.</summary>
        Public Function GetParamString(p As Parameter, asPath As Boolean) As String
            Return If(asPath, parameterPaths(p), p.ToString())
        End Function

        ''' <summary>A NinjaParams.params text (one "name=value" per line) as a ";"-separated list without empty lines.</summary>
        Public Function GetCleanParams(params As Object) As String
            Return String.Join(";", Split(Convert.ToString(params).Replace(vbCr, ""), vbLf).Select(Function(l) l.Trim()).Where(Function(l) l > ""))
        End Function
    End Module
End Namespace
