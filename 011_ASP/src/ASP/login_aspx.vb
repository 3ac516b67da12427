' Builds the ASP.NET login page's control tree in code: a head titled "login", then a form holding
' a borderless table with labels, a name box, a password box, a button and an alert label.
' FrameworkInitialize drives the build by calling BuildControlTree, which adds the document pieces
' to the page in render order, and BuildForm1 does the same for the table rows. Each Build method
' for a server control also stores that control in the matching member so the inherited login
' class can use it. The file list used for change tracking is built once and shared by all
' instances through two Shared fields.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class login_aspx
        Inherits Global.login

        ''' <summary>
        ''' Set by the first constructor call, so later instances skip rebuilding the dependency
        ''' list.
        ''' </summary>
        Private Shared pageInitialized As Boolean
        ''' <summary>
        ''' Holds the wrapped list of the markup and code-behind files. New produces it once, and
        ''' FrameworkInitialize passes it to AddWrappedFileDependencies for every instance.
        ''' </summary>
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/login.aspx"
            If Not pageInitialized Then
                ' An upper bound of 1 gives two slots, one for each file the page depends on.
                Dim dependencies(1) As String
                dependencies(0) = "~/login.aspx"
                dependencies(1) = "~/login.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                pageInitialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False means methods named like Page_Load are not bound automatically, so any handlers in
        ''' the base class must be wired explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function BuildDocumentStart() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf)
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitleText() As LiteralControl
            Return New LiteralControl("login")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            ' The title gets its text as a parsed child literal, so it renders as a title element
            ' containing "login".
            Dim title As New HtmlTitle()
            Dim accessor As IParserAccessor = title
            accessor.AddParsedSubObject(BuildTitleText())
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            ' The string argument gives the tag name the head renders with.
            Dim head As New HtmlHead("head")
            Dim accessor As IParserAccessor = head
            accessor.AddParsedSubObject(BuildTitle())
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyStart() As LiteralControl
            Return New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTableStart() As LiteralControl
            ' Opens the table and its first row, leaving the two-column title cell open.
            ' BuildNameRowStart closes that cell after lbl_Title, so each literal must stay next
            ' to its partner in BuildForm1.
            Return New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & "<TABLE id=""Table1"" cellSpacing=""0"" cellPadding=""0"" border=""0"">" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "<TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & vbTab & "<TD colSpan=""2"" height=""30"">")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblTitle() As Label
            Dim ctl As New Label()
            ' Stored in the lbl_Title member so the page's own code can set its text.
            lbl_Title = ctl
            ' The skin is applied before ID and the other properties are set, so any value
            ' assigned afterwards overrides the skin's value.
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "lbl_Title"
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildNameRowStart() As LiteralControl
            Return New LiteralControl("</TD>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "</TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "<TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & vbTab & "<TD height=""20"">")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblLoginName() As Label
            Dim ctl As New Label()
            lbl_LoginName = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "lbl_LoginName"
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildNameCellBreak() As LiteralControl
            ' Closes the label cell and opens the input cell in the same row.
            Return New LiteralControl("</TD>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<TD>")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTBoxLoginName() As TextBox
            Dim ctl As New TextBox()
            tBox_LoginName = ctl
            ' The skin goes first and Columns = 20 comes after, so this explicit width of 20
            ' characters wins over any width from the skin.
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "tBox_LoginName"
            ctl.Columns = 20
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPswRowStart() As LiteralControl
            Return New LiteralControl("</TD>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "</TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "<TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & vbTab & "<TD height=""20"">")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblLoginPsw() As Label
            Dim ctl As New Label()
            lbl_LoginPsw = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "lbl_LoginPsw"
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildPswCellBreak() As LiteralControl
            Return New LiteralControl("</TD>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<TD>")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTBoxLoginPsw() As TextBox
            Dim ctl As New TextBox()
            tBox_LoginPsw = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "tBox_LoginPsw"
            ctl.Columns = 20
            ' Password mode renders a masked input and does not write the typed value back into
            ' the box after a postback.
            ctl.TextMode = TextBoxMode.Password
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildButtonRowStart() As LiteralControl
            ' The button row gets an empty first cell so the button lines up in the column under
            ' the two text boxes.
            Return New LiteralControl("</TD>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "</TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "<TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & vbTab & "<TD height=""20""></TD>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & vbTab & "<TD>")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBtnLogin() As Button
            Dim ctl As New Button()
            ' Stored in btn_Login so the inherited page code can reach the button.
            btn_Login = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "btn_Login"
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildAlertRowStart() As LiteralControl
            ' The alert row's single cell spans both columns, like the title row.
            Return New LiteralControl("</TD>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "</TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "<TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & vbTab & "<TD colSpan=""2"" height=""20"">")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLblAlert() As Label
            Dim ctl As New Label()
            lbl_Alert = ctl
            ctl.ApplyStyleSheetSkin(Me)
            ctl.ID = "lbl_Alert"
            Return ctl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTableEnd() As LiteralControl
            Return New LiteralControl("</TD>" & vbCrLf &
                                      vbTab & vbTab & vbTab & vbTab & "</TR>" & vbCrLf &
                                      vbTab & vbTab & vbTab & "</TABLE>" & vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            ' Stored in the form1 member before its children are added, so the member refers to
            ' the same form that is placed in the page.
            form1 = form
            form.ID = "form1"
            Dim accessor As IParserAccessor = form
            ' Children render in the order they are added. The literal pieces open and close TR
            ' and TD tags around the controls, so reordering or dropping one leaves the table
            ' markup unbalanced. For example, BuildPswRowStart closes the name box's cell and row
            ' before the cell for lbl_LoginPsw opens.
            accessor.AddParsedSubObject(BuildTableStart())
            accessor.AddParsedSubObject(BuildLblTitle())
            accessor.AddParsedSubObject(BuildNameRowStart())
            accessor.AddParsedSubObject(BuildLblLoginName())
            accessor.AddParsedSubObject(BuildNameCellBreak())
            accessor.AddParsedSubObject(BuildTBoxLoginName())
            accessor.AddParsedSubObject(BuildPswRowStart())
            accessor.AddParsedSubObject(BuildLblLoginPsw())
            accessor.AddParsedSubObject(BuildPswCellBreak())
            accessor.AddParsedSubObject(BuildTBoxLoginPsw())
            accessor.AddParsedSubObject(BuildButtonRowStart())
            accessor.AddParsedSubObject(BuildBtnLogin())
            accessor.AddParsedSubObject(BuildAlertRowStart())
            accessor.AddParsedSubObject(BuildLblAlert())
            accessor.AddParsedSubObject(BuildTableEnd())
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEnd() As LiteralControl
            Return New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ctrl As login_aspx)
            ' The culture is set before any child is built, so every control is created under the
            ' culture chosen for the request.
            InitializeCulture()
            Dim accessor As IParserAccessor = ctrl
            ' The page gets five top-level children: the doctype and html opening text, the head,
            ' the body opening text, the form, and the closing text.
            accessor.AddParsedSubObject(BuildDocumentStart())
            accessor.AddParsedSubObject(BuildHead())
            accessor.AddParsedSubObject(BuildBodyStart())
            accessor.AddParsedSubObject(BuildForm1())
            accessor.AddParsedSubObject(BuildDocumentEnd())
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs first. The tree is built next, so that later lifecycle
            ' stages find every control in place.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Registers the markup and code-behind files with the page so that edits to them are
            ' tracked.
            AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation for this request, so form, query string and cookie
            ' values are checked when they are first read.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed integer for this page type.
            Return 1360782745
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            ' Passes the request straight to the base page, which runs the full page lifecycle,
            ' including FrameworkInitialize.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
