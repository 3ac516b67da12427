Imports Xunit

<Collection("site")>
Public Class ResourcesTests
    ''' <summary>A scheme set, the fallback of an unknown scheme to the main set, other languages, and the English classic set that other languages fall back to.</summary>
    <Theory>
    <InlineData(1031, "calranex", "div_or", "oder")>
    <InlineData(1033, "calranex", "pt_pluralSeconds", "s")>
    <InlineData(1031, "noscheme", "lit_back", "Zurück")>
    <InlineData(1034, "", "lit_back", "Atrás")>
    <InlineData(1036, "", "pt_eldatro_footer_buy", "Acheter des licences")>
    <InlineData(1048, "classic", "btn_startTrial", "Start trial")>
    Public Sub GetResourceManager_GivesWrittenText(lcid As Integer, scheme As String, name As String, expected As String)
        Dim rm = HelpersAutoprov.Helpers.Resources.GetResourceManager(1033, lcid, scheme)
        Assert.Equal(expected, HelpersAutoprov.Helpers.Resources.GetString(rm, False, name))
    End Sub
End Class
