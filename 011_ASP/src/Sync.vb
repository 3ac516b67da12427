Imports System.IO
Imports AutoprovLibs
Imports HelpersAutoprov

Friend Class Sync

    ''' <summary>
    ''' Builds the sync response from the incoming request stream. It then streams that response
    ''' back, protected with the license's saltKey.
    ''' </summary>
    Friend Shared Sub ManageSync(xLicense As ServerLicense.Lic, requestInputStream As Stream, contentLength As Integer)
        Dim syncResponse = dbSync.PhoneLicensing.ReceiveSyncRequest(xLicense, requestInputStream, contentLength)
        dbSync.PhoneLicensing.StreamSyncResponse(syncResponse, xLicense.saltKey)

    End Sub

    ''' <summary>
    ''' Passes the stream to the removal handler. Its result is not written back by this method.
    ''' </summary>
    Friend Shared Sub LicenseRemoval(xLicense As ServerLicense.Lic, requestInputStream As Stream, contentLength As Integer)
        Dim syncResponse = dbSync.PhoneLicensing.ReceiveLicenseRemovalFromPrimary(xLicense, requestInputStream, contentLength)
    End Sub


End Class
