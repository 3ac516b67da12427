Imports AutoprovLibs
Imports System.Xml
Imports System.Text
Imports System.Web.UI.WebControls

Public Class form
    Inherits System.Web.UI.Page
    Private _formType As AutoprovConsts.FormType = AutoprovConsts.FormType.Default
    Private _phoneId As String = "PHONE_ID_COMES_HERE"


    ''' <summary>
    ''' Loads the form row for a fixed id. If the row is missing, the save button and placeholder
    ''' are hidden. Otherwise the stored content is inserted as literal markup. Errors are logged by
    ''' message only, and the page continues.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Try
            Dim formId = "28682c80efd44308953fcfe80ce0e07d"
            Dim DR = Queries2.Forms.GetForm(formId)
            If DR Is Nothing Then
                btn_save.Visible = False
                ph_form.Visible = False
                Exit Sub
            End If
            Dim xhtml As New Literal
            xhtml.Text = DR("content")
            ph_form.Controls.Add(xhtml)

            btn_save.Text = "Speichern"
        Catch ex As Exception
            HelpersAutoprov.Log.WriteLog("form.aspx", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes every posted field as an Item element of an indented UTF-8 XML document. ASP.NET's
    ''' __VIEWSTATE and __EVENTVALIDATION fields and the save button itself are left out. The result
    ''' is sent as form.xml.
    ''' </summary>
    Protected Sub btn_save_Click(sender As Object, e As EventArgs) Handles btn_save.Click
        Dim names = Request.Form.AllKeys

        Dim ms As New IO.MemoryStream
        Dim xws = New System.Xml.XmlWriterSettings
        xws.Indent = True
        xws.Encoding = System.Text.Encoding.UTF8
        Dim xw = XmlWriter.Create(ms, xws)
        With xw
            .WriteStartDocument()
            .WriteStartElement("Form")
            ' An enum converted implicitly to String gives its numeric value, not its name.
            .WriteAttributeString("type", _formType)
            .WriteAttributeString("phoneId", _phoneId)
            For i = 0 To names.Length - 1
                If names(i) <> "__VIEWSTATE" And names(i) <> "__EVENTVALIDATION" And names(i) <> btn_save.ID Then
                    .WriteStartElement("Item")
                    .WriteAttributeString("name", names(i))
                    .WriteAttributeString("value", Request.Form(names(i)))
                    .WriteEndElement()
                End If
            Next
            .WriteEndElement()
            .WriteEndDocument()
            ' Closing the writer flushes its buffer into ms. Without this, ToArray could return an
            ' incomplete document.
            .Close()
        End With
        HelpersObnorelPublic.HTTP.ResponseBYTE(ms.ToArray, "form.xml", HelpersObnorelPublic.HTTP.ResponseType.StreamXML, Nothing, True)


    End Sub


End Class
