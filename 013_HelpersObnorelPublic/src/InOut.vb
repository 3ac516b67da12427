Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Text

Namespace HelpersObnorelPublic
    ''' <summary>
    ''' Reads files and streams into byte arrays and turns bytes into text.
    ''' </summary>
    Public Class InOut

        ''' <summary>Whether the file exists and can be opened for reading.</summary>
        Public Shared Function FileIsAccessible(path As String) As Boolean
            Try
                ' The file is opened only to test access, and Using closes it at once; any
                ' exception, including a missing file or a bad path, gives False.
                Using File.OpenRead(path)
                    Return True
                End Using
            Catch
                Return False
            End Try
        End Function

        Public Shared Function FileToByteArray(folder As String, fileName As String) As Byte()
            ' Path.Combine drops folder when fileName is itself rooted; a missing file throws from
            ' ReadAllBytes.
            Return File.ReadAllBytes(Path.Combine(folder, fileName))
        End Function

        ''' <summary>Up to length bytes read from the stream.</summary>
        Public Shared Function StreamToByteArray(stream As Stream, length As Integer) As Byte()
            Dim buffer(length - 1) As Byte
            Dim done As Integer = 0
            Do While done < length
                ' Read may return fewer bytes than asked for, so the loop keeps reading at offset
                ' done until length bytes have arrived or Read returns 0 at the end of the stream.
                Dim read As Integer = stream.Read(buffer, done, length - done)
                If read = 0 Then Exit Do
                done += read
            Loop
            ' Trims the buffer to what was actually read: asking for 100 bytes from a 40-byte
            ' stream returns 40 bytes.
            Array.Resize(buffer, done)
            Return buffer
        End Function

        Public Shared Function ByteArrayToString(bytes As Byte()) As String
            ' UTF-8 decoding of the whole array; byte sequences that are not valid UTF-8 come out
            ' as replacement characters.
            Return Encoding.UTF8.GetString(bytes)
        End Function

    End Class

    ''' <summary>
    ''' Sends HTML mail through SMTP with the server and account taken from a Structures.SMTP.
    ''' </summary>
    Public Class EMail

        Public Enum EmailReceiverType
            ''' <summary>
            ''' The only receiver type; SendMail puts every receiver on the To line whatever its
            ''' Type.
            ''' </summary>
            regular
        End Enum

        ''' <summary>
        ''' One recipient: its type and its address text.
        ''' </summary>
        Public Class EmailReceiver
            Public Property Type As EmailReceiverType
            Public Property Address As String

            Public Sub New(type As EmailReceiverType, address As String)
                Me.Type = type
                Me.Address = address
            End Sub
        End Class

        ''' <summary>
        ''' Sends an HTML mail with the files attached through the SMTP server, or through the one that the
        ''' settings SMTP_HOST and SMTP_PORT name. False with the reason in errorMessage when it fails.
        ''' </summary>
        Public Shared Function SendMail(smtp As Structures.SMTP, receivers As List(Of EmailReceiver), subject As String, body As String, attachments As IEnumerable(Of String), ByRef errorMessage As String) As Boolean
            ' Non-empty settings take priority over smtp: SMTP_HOST replaces smtp.Host, and
            ' SMTP_PORT, converted with CInt, replaces smtp.Port.
            Dim host As String = ConfigurationManager.AppSettings("SMTP_HOST")
            Dim port As String = ConfigurationManager.AppSettings("SMTP_PORT")
            Try
                ' Disposing the message also releases the attachments and the files they opened;
                ' an ill-formed From address throws FormatException, which becomes False.
                Using mail As New MailMessage With {.From = New MailAddress(smtp.From), .Subject = subject, .Body = body, .IsBodyHtml = True},
                      client As New SmtpClient(If(String.IsNullOrEmpty(host), smtp.Host, host), If(String.IsNullOrEmpty(port), smtp.Port, CInt(port))) With {
                          .EnableSsl = smtp.Ssl,
                          .Credentials = New NetworkCredential(smtp.User, smtp.Password, smtp.Domain)
                      }
                    ' receivers must not be Nothing; To.Add parses each address, so a malformed
                    ' one raises FormatException and no mail is sent.
                    For Each receiver In receivers
                        mail.To.Add(receiver.Address)
                    Next
                    ' Nothing for attachments means no files; a missing file throws
                    ' FileNotFoundException, which is an IOException, so the result is False.
                    For Each fileName In If(attachments, Enumerable.Empty(Of String)())
                        mail.Attachments.Add(New Attachment(fileName))
                    Next
                    client.Send(mail)
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is SmtpException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IOException
                errorMessage = ex.Message
                Return False
            End Try
        End Function

    End Class
End Namespace

Namespace HelpersObnorelPublic.Structures
    ''' <summary>An SMTP server and the account that sends through it.</summary>
    Public Class SMTP
        Public Property Host As String
        Public Property Port As Integer
        Public Property Ssl As Boolean
        Public Property User As String
        Public Property Password As String
        ''' <summary>
        ''' The sender address, parsed by MailAddress in SendMail.
        ''' </summary>
        Public Property From As String
        ''' <summary>
        ''' Passed with User and Password into the NetworkCredential.
        ''' </summary>
        Public Property Domain As String

        Public Sub New(host As String, port As Integer, ssl As Boolean, user As String, password As String, from As String, domain As String)
            Me.Host = host
            Me.Port = port
            Me.Ssl = ssl
            Me.User = user
            Me.Password = password
            Me.From = from
            Me.Domain = domain
        End Sub
    End Class
End Namespace
