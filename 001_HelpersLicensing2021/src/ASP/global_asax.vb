Namespace ASP

    ''' <summary>
    ''' Adds no members of its own; all behaviour comes from Global_asax.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class global_asax
        Inherits Global.Global_asax
    End Class
End Namespace
