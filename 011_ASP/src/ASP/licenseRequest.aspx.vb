' Serves ~/licenseRequest.aspx on top of the licenseRequest class. The constructor records the
' page's path and builds a dependency list once per type. FrameworkInitialize then sets up
' culture, registers those dependencies and enables request validation before the request is
' processed.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licenserequest_aspx
        Inherits Global.licenseRequest

        ''' <summary>
        ''' Shared by every instance. The first constructor sets it, so later instances reuse the
        ''' cached dependency list instead of rebuilding it.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/licenseRequest.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licenseRequest.aspx"
                dependencies(1) = "~/licenseRequest.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is counted in seconds, so this raises the time limit for requests to
            ' this page far above the usual default.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' False means methods such as Page_Load are not bound to events by their names;
                ' any handlers must be attached explicitly.
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As licenserequest_aspx)
            ' No child controls are added, so only the culture setup runs while the tree is built.
            InitializeCulture()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Comes after the tree and dependencies are in place. Posted, query and cookie values
            ' are checked when those collections are later read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 5381
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
