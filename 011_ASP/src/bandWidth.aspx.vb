Imports System.Text
Imports System.Web.SessionState
Imports HelpersObnorelPublic
Imports HelpersAutoprov

Public Class bandWidth
    Inherits System.Web.UI.Page : Implements IRequiresSessionState

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim User_Agent As String, Length As Integer
            Dim Request_Method As String, BandWidth_Literal_Must_Agent_Data_Size As Integer
            Dim Band_Width_Other_Agents_Data_Size As Integer, Agent As String
            Dim Agent_Length As String

            'Se almacena el user agent y el metodo http del request
            User_Agent = Request.ServerVariables("HTTP_USER_AGENT")
            Request_Method = Request.ServerVariables("REQUEST_METHOD")
            BandWidth_Literal_Must_Agent_Data_Size = 2097152
            Band_Width_Other_Agents_Data_Size = 1024

            'Parametros asociados al web.config
            If IsNumeric(Consts.g_WC_BAND_WIDTH_MUST_AGENT_DATA_SIZE) Then BandWidth_Literal_Must_Agent_Data_Size = CInt(Consts.g_WC_BAND_WIDTH_MUST_AGENT_DATA_SIZE)
            If IsNumeric(Consts.g_WC_BAND_WIDTH_OTHER_AGENTS_DATA_SIZE) Then Band_Width_Other_Agents_Data_Size = CInt(Consts.g_WC_BAND_WIDTH_OTHER_AGENTS_DATA_SIZE)

            'Se obtiene el agente a medir y el tamaño si es que se envian por medio de la url
            Agent = Request.QueryString("agent")
            Agent_Length = Request.QueryString("length")
            If Agent = "" Then
                If Consts.g_WC_BAND_WIDTH_MUST_AGENT = "" Then
                    Agent = "BandWidthTest"
                Else
                    Agent = Consts.g_WC_BAND_WIDTH_MUST_AGENT
                End If
            End If

            Dim Binari_State As StringBuilder = New StringBuilder
            Length = 0

            If Agent_Length > "" AndAlso IsNumeric(Agent_Length) Then
                Length = CInt(Agent_Length)
            End If

            If Request_Method = "GET" Then

                'Esta es la parte que valida que agente estamos utilizando, si coincide se le carga
                'el tamaño configurado para el agente, que es generalmente de 2 megas
                If User_Agent IsNot Nothing AndAlso User_Agent.ToLower.IndexOf(Agent.ToLower) > -1 Then
                    If Length = 0 Then
                        'Se asigna el tamaño predeterminado tambien puede venir como parametro por la url
                        Length = BandWidth_Literal_Must_Agent_Data_Size
                    End If
                Else
                    'Si el agente no coincide se usa el tamaño establecido en la configuracion para otros agentes
                    Length = Band_Width_Other_Agents_Data_Size
                End If

                'Agrega caracteres vacíos hasta el tamaño especificado, para generar el payload de carga.
                Binari_State.Append(Chr(0), Length)
            End If

            'Exporta y escribe en la salida del Http.Response el contenido de los caracteres.
            HelpersObnorelPublic.HTTP.ResponseBYTE(Binari_State, "payload.bin", HelpersObnorelPublic.HTTP.ResponseType.Attachment, Nothing, False)

        Catch ex As Exception
            Log.WriteLog("bandWidth.aspx", ex.Message)
        End Try
    End Sub

End Class
