' Builds the fixed control tree for ~/dev/dev_yoda.aspx on top of the dev_dev_yoda page class. The
' tree is an HTML skeleton: the doctype and opening html tag, a head holding an empty title, a
' body, a form with ID form1 wrapping an empty div, and the closing tags. The constructor sets the
' virtual path and builds the file-dependency list once per type. FrameworkInitialize then builds
' the tree, attaches those dependencies and turns on request validation, in that order.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class dev_dev_yoda_aspx
        Inherits Global.dev_dev_yoda

        ''' <summary>
        ''' Shared, so the dependency list is built on the first construction and reused by every
        ''' later instance.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/dev/dev_yoda.aspx"
            If Not initialized Then
                ' With an upper bound of 1 the array holds two paths: the markup file and its
                ' code-behind.
                Dim dependencies(1) As String
                dependencies(0) = "~/dev/dev_yoda.aspx"
                dependencies(1) = "~/dev/dev_yoda.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30,000,000 allows roughly 347 days per request.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False means Page_ methods are not wired by name, so the base page attaches its handlers
        ''' with Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildControlDocumentStart() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        End Function

        Private Function BuildControlTitle() As HtmlTitle
            Return New HtmlTitle()
        End Function

        Private Function BuildControlHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = BuildControlTitle()
            ' The title goes in through IParserAccessor, so it becomes the head's child in the
            ' same way parsed markup would.
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Return head
        End Function

        Private Function BuildControlBodyStart() As LiteralControl
            Return New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        End Function

        Private Function BuildControlFormContent() As LiteralControl
            Return New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "    " & vbCrLf & "    </div>" & vbCrLf & "    ")
        End Function

        Private Function BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim content As LiteralControl = BuildControlFormContent()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(content)
            Return form
        End Function

        Private Function BuildControlDocumentEnd() As LiteralControl
            Return New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Function

        Private Sub BuildControlTree(ctrl As dev_dev_yoda_aspx)
            InitializeCulture()
            Dim documentStart As LiteralControl = BuildControlDocumentStart()
            ' The order of these AddParsedSubObject calls is the render order. Moving any of them
            ' would emit tags out of sequence.
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(documentStart)
            Dim head As HtmlHead = BuildControlHead()
            parser.AddParsedSubObject(head)
            Dim bodyStart As LiteralControl = BuildControlBodyStart()
            parser.AddParsedSubObject(bodyStart)
            Dim form As HtmlForm = BuildControlform1()
            parser.AddParsedSubObject(form)
            Dim documentEnd As LiteralControl = BuildControlDocumentEnd()
            parser.AddParsedSubObject(documentEnd)
        End Sub

        ''' <summary>
        ''' The base initialization runs first, then the tree is built and the dependencies are
        ''' attached. ValidateInput comes last and makes later reads of form, query string and
        ''' cookie values subject to validation.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a constant instead of computing a hash, so every instance reports the same
        ''' value.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1616687229
        End Function

        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
