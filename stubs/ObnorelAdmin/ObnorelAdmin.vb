Imports System.Net
Imports AutoprovSharedLibs.Structures.ObnorelAdmin

''' <summary>
''' Stand-in for the ObnorelAdmin service, which tells license_register_phone.ashx and
''' dev_RequestFromObnorel.aspx whether P2P encryption was bought for a customer's invoice and article.
''' It listens on http://127.0.0.1:$OBNOREL_PORT/ (default 8092): a POST to ?sessionid=&lt;key&gt;&amp;requ_type=1
''' carries a RequestEnableP2PEncryption serialized and encrypted with the session id, and is answered by a
''' ResponseEnableP2PEncryption the same way. Nothing is bought here: the answer is False unless a test's
''' own call PUT /p2p?customer=&amp;invoice=&amp;article= has marked that purchase.
''' </summary>
Module ObnorelAdmin
    ReadOnly purchases As New HashSet(Of String)

    Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", If(Environment.GetEnvironmentVariable("OBNOREL_PORT"), "8092")))
        listener.Start()
        Do
            Dim ctx = listener.GetContext()
            Try
                Dim q = ctx.Request.QueryString
                If ctx.Request.HttpMethod = "PUT" Then
                    SyncLock purchases
                        purchases.Add(String.Join("|", q("customer"), q("invoice"), q("article")))
                    End SyncLock
                Else
                    Dim body = HelpersObnorelPublic.InOut.StreamToByteArray(ctx.Request.InputStream, CInt(ctx.Request.ContentLength64))
                    Dim requ = HelpersObnorelPublic.Data.DeserializeObject(Of Request.RequestEnableP2PEncryption)(body, True, q("sessionid"))
                    Dim resp As New Response.ResponseEnableP2PEncryption()
                    SyncLock purchases
                        resp.EnableP2PEncryption = requ IsNot Nothing AndAlso purchases.Contains(String.Join("|", requ.CustomerGUID, requ.InvoiceGUID, requ.ArticleGUID))
                    End SyncLock
                    Dim data = HelpersObnorelPublic.Data.SerializeObject(resp, True, q("sessionid"))
                    ctx.Response.OutputStream.Write(data, 0, data.Length)
                End If
            Catch ex As Exception
                ctx.Response.StatusCode = 400
            End Try
            ctx.Response.Close()
        Loop
    End Sub
End Module
