Partial Public Class xwcg

  ''' <summary>
  ''' Takes the server licence from Application into the _lic* fields; without a valid one the page
  ''' answers the licence error and the request ends here.
  ''' </summary>
  Private Function checkApplicationLicence() As Boolean
    _license = TryCast(Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)

    If _license Is Nothing OrElse Not _license.isValidLicence Then
      responseErrorHTML(errorMessage.invalidLicence)
      Return False
    End If

    With _license
      _licIsValidLicence = .isValidLicence
      _licSaltKey = .saltKey
      _licSimultaneousPolls = .seats
      _licAllowDisablePoll = .allowDisablePoll
      _licActivatePollTimer = .activatePollTimer
      _licPollTimer = .pollTimer
      _licAutoprovURL = .autoprovURL
      _licValidUntil = .validUntil
      _licEnableBranding = .enableBranding
      _licParams = .Params
      _licEnableFallback = .enableFallback
      _licFallbackURL = .fallbackAutoprovURL
      _licServerGUID = .serverGUID
      _licEnableACS = .enableACS
    End With

    Return True
  End Function

End Class
