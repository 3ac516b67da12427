' Code-behind whose page takes read/write session state and has an empty Page_Init.
Imports System.Web.SessionState

Partial Class GlobalExceptionHandler
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

    End Sub
End Class
