Namespace HelpersAutoprov.PhoneParams
    ''' <summary>One parameter of a phone's .apr file.</summary>
    Public Class AprParam
        Public Property Name As String
        Public Property Value As String

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = Convert.ToString(value)
        End Sub
    End Class

    Public Module AprParams
        Public Function GetAprParamValue(params As List(Of AprParam), name As String) As String
            Dim p As AprParam = params?.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            Return If(p Is Nothing, "", p.Value)
        End Function

        ''' <summary>The parameters as the phone's list: "name=value" joined by "|".</summary>
        Public Function SerializeAprParams(params As List(Of AprParam)) As String
            Return String.Join("|", params.Select(Function(p) p.Name & "=" & p.Value))
        End Function

        ''' <summary>
        ''' The parameters of NinjaParams/NinjaGroups rows (column "params", one "name=value" per line),
        ''' merged in the order given: a later row's value replaces an earlier one. A row may be Nothing.
        ''' </summary>
        Public Function GetDbAprParams(ParamArray rows As DataRow()) As List(Of AprParam)
            Dim result As New List(Of AprParam)
            For Each row As DataRow In rows
                If row IsNot Nothing AndAlso row.Table.Columns.Contains("params") Then
                    For Each p As Params.STRUCT_PARAM In Params.GetParamsArray(Convert.ToString(row("params")).Replace(vbCr, ""), vbLf)
                        Dim known As AprParam = result.Find(Function(x) String.Equals(x.Name, p.paramName, StringComparison.OrdinalIgnoreCase))
                        If known Is Nothing Then result.Add(New AprParam(p.paramName, p.paramValue)) Else known.Value = p.paramValue
                    Next
                End If
            Next
            Return result
        End Function
    End Module
End Namespace
