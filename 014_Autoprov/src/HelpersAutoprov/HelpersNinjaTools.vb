Imports System.IO
Imports System.Text

Namespace HelpersAutoprov.HelpersNinjaTools
    Public Module NinjaToolsHelpers
        Private Const AprParamsMarker As String = "%%PARAMS%%"

        Private ReadOnly tools As New NinjaTools.NinjaComToolsClass

        Public Function EncryptString(plainText As String, key As String) As String
            Return tools.EncryptString(plainText, key)
        End Function

        Public Function DecryptString(cipherText As String, key As String) As String
            Return tools.DecryptString(cipherText, key)
        End Function

        ''' <summary>
        ''' The .apr template at templatePath with the parameters ("name=value" joined by "|"), one
        ''' per line, written in place of the line "%%PARAMS%%"; encrypted with encryptionKey when one is
        ''' given. offset is where the block starts in the bytes. On failure the result is Nothing
        ''' and [error] says why.
        ''' </summary>
        Public Function GenerateKeyBuffer(ByRef [error] As String, ByRef offset As Integer, templatePath As String, params As String, encryptionKey As String) As Byte()
            templatePath = If(templatePath, "").Replace("\"c, Path.DirectorySeparatorChar)
            If Not File.Exists(templatePath) Then
                [error] = "APR template not found: " & templatePath
                Return Nothing
            End If
            Dim template As String = File.ReadAllText(templatePath)
            Dim markerAt As Integer = template.IndexOf(AprParamsMarker, StringComparison.Ordinal)
            If markerAt < 0 Then
                [error] = "APR template has no parameter block: " & templatePath
                Return Nothing
            End If
            Dim block As String = String.Join(Environment.NewLine, Split(If(params, ""), "|").Where(Function(p) p > ""))
            If encryptionKey > "" Then block = EncryptString(block, encryptionKey)
            [error] = ""
            offset = Encoding.UTF8.GetByteCount(template.Substring(0, markerAt))
            Return Encoding.UTF8.GetBytes(template.Substring(0, markerAt) & block & template.Substring(markerAt + AprParamsMarker.Length))
        End Function
    End Module
End Namespace
