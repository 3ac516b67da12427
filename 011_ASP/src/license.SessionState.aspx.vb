Imports System.Web.SessionState

Partial Public Class license
    Implements IRequiresSessionState
End Class
