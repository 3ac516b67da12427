' Serves the page at ~/xwcg.aspx by deriving from the xwcg code-behind type and adding the
' framework setup. The constructor sets the virtual path, records the page's file dependencies
' once per application domain, and raises the script timeout. FrameworkInitialize runs the base
' setup, builds an empty control tree, attaches those dependencies and turns on request
' validation. Request processing is passed unchanged to the base page.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class xwcg_aspx
        Inherits Global.xwcg

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/xwcg.aspx"
            ' Only the first instance builds the dependency list; later instances reuse it through
            ' the shared fields.
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/xwcg.aspx"
                dependencies(1) = "~/xwcg.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is counted in seconds, so this value lets a request run for a very
            ' long time.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not bound by name, so page events need explicit
        ''' wiring.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As xwcg_aspx)
            InitializeCulture()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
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
