' Backs services.aspx with a page type derived from services that declares no markup controls, so
' its tree build only initializes culture. The constructor records the virtual path and, for the
' first instance only, the file dependencies. FrameworkInitialize registers those dependencies
' after base initialization and does not turn on request validation.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class services_aspx
        Inherits Global.services

        ''' <summary>
        ''' These are filled by the first instance and shared by all later ones, as on the exception
        ''' handler page.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/services.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/services.aspx"
                dependencies(1) = "~/services.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False turns off name-based wiring of Page_ event methods for this page.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As services_aspx)
            ' There are no child controls, so culture setup is the whole build.
            InitializeCulture()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 5381
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
