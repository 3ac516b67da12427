' Builds server-side HTML controls listing license keys that are active, not deleted and linked to
' a given licid, each with an activate button, inside a caller's wrapper element. The caller
' constructs the class with a c_labels set of display texts, then calls
' DrawPotentialActivationKey. That method clears the wrapper and appends three rows: a header
' hint, the key table built by DrawTable, and a footer button. AppendRow attaches its row to the
' wrapper itself, while the button builders return detached controls that the caller places. All
' builders read the shared Labels instance set in the constructor.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports AutoprovLibs.v1.KeysLicense.Autoprovisioning

Public Class RenderPotentialActivationKeys

    ''' <summary>
    ''' Set once by the constructor; every header text and button caption is read from it while
    ''' drawing.
    ''' </summary>
    Dim Labels As c_labels

    Sub New(inLabels As c_labels)
        Labels = inLabels
    End Sub

    ''' <summary>
    ''' Carries the caller's display texts. The Friend fields are readable only inside this
    ''' assembly.
    ''' </summary>
    Public Class c_labels
        Public Sub New(inHeader As String, inCuNr As String, inKey As String, inValidUntil As String, inBtnActivate As String, inBtnExpired As String, inBtnAddNew As String)
            pt_availLicense_header = inHeader
            pt_availLicense_cunr = inCuNr
            pt_availLicense_key = inKey
            pt_availLicense_validUntil = inValidUntil
            pt_availLicense_btn_activate = inBtnActivate
            pt_availLicense_btn_expired = inBtnExpired
            pt_availLicense_btn_addNew = inBtnAddNew
        End Sub

        Friend pt_availLicense_header As String
        Friend pt_availLicense_cunr As String
        Friend pt_availLicense_key As String
        Friend pt_availLicense_validUntil As String

        Friend pt_availLicense_btn_activate As String
        Friend pt_availLicense_btn_expired As String
        Friend pt_availLicense_btn_addNew As String

    End Class


    ''' <summary>
    ''' Adds the row to wrapperControl before returning it, so callers only fill it; cssClass
    ''' follows the fixed row classes.
    ''' </summary>
    Private Function AppendRow(wrapperControl As HtmlControls.HtmlGenericControl, cssClass As String) As HtmlControls.HtmlGenericControl
        Dim div = New HtmlGenericControl("div")
        With div
            .Attributes.Add("class", "row my-2 align-items-center " & cssClass)
        End With
        wrapperControl.Controls.Add(div)
        Return div
    End Function

    Private Function AppendCol(innerHTML As String, cssClass As String) As HtmlControls.HtmlGenericControl
        Dim div = New HtmlGenericControl("div")
        With div
            .InnerHtml = innerHTML
        End With
        With div
            .Attributes.Add("class", cssClass)
        End With
        Return div
    End Function

    ''' <summary>
    ''' One flag picks the expired caption, disables the button and adds the "disabled" class. Data
    ''' attributes are written only for non-empty values, so client script may find either one
    ''' absent.
    ''' </summary>
    Private Function AppendActivateButton(licenseKeyGUID As String, customerNumber As String, disabled As Boolean) As HtmlButton
        Dim btn = New HtmlButton()
        With btn
            .InnerHtml = IIf(disabled, Labels.pt_availLicense_btn_expired, Labels.pt_availLicense_btn_activate)
            .Disabled = disabled
        End With
        With btn
            .Attributes.Add("class", "btn btn-primary btn_activateLicense " & IIf(disabled, "disabled", ""))
        End With
        If Not String.IsNullOrEmpty(customerNumber) Then
            btn.Attributes.Add("data-customer-number", customerNumber)
        End If
        If Not String.IsNullOrEmpty(licenseKeyGUID) Then
            btn.Attributes.Add("data-license-key-guid", licenseKeyGUID)
        End If

        Return btn
    End Function

    ''' <summary>
    ''' Rendered as a div with button classes, captioned with the add-new label and carrying the
    ''' data-dismis attribute as written.
    ''' </summary>
    Private Function AppendCloseButton() As HtmlControls.HtmlGenericControl
        Dim btnClose = New HtmlGenericControl("div")
        With btnClose
            .InnerHtml = Labels.pt_availLicense_btn_addNew
        End With
        With btnClose
            .Attributes.Add("class", "col-xs-12 btn btn-sm btn-secondary w-100 btn_deactivateLicense")
            .Attributes.Add("data-dismis", "modal")
        End With
        Return btnClose
    End Function

    Sub DrawPotentialActivationKey(licid As String, wrapperControl As HtmlControls.HtmlGenericControl, potentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey))
        ' A key is kept only when Deleted is False and IsActive is True.
        Dim activePotentialActivationKeys = potentialActivationKeys.FindAll(Function(x As JugglerKey) (Not x.Deleted) And (x.IsActive))

        ' Returns before clearing, so when no key qualifies the wrapper keeps whatever it already
        ' showed.
        If activePotentialActivationKeys.Count = 0 Then
            Exit Sub
        End If

        ' Clearing first stops repeated calls from stacking duplicate rows.
        wrapperControl.Controls.Clear()

        Dim hint = AppendRow(wrapperControl, "hint")
        hint.Controls.Add(New HtmlControls.HtmlGenericControl("div") With {.InnerHtml = Labels.pt_availLicense_header})

        hint = AppendRow(wrapperControl, "div_table_fixed")
        ' The licid match happens later, inside DrawTable, so this table can contain only its
        ' header row even though the count check passed.
        hint.Controls.Add(DrawTable(licid, activePotentialActivationKeys))

        Dim btnClose = AppendRow(wrapperControl, "footer")
        btnClose.Controls.Add(AppendCloseButton())


    End Sub

    Private Function DrawTable(licid As String, activePotentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey)) As WebControls.Table
        Dim tbl = New WebControls.Table()

        Dim lohnThead = New WebControls.TableHeaderRow()
        tbl.Controls.Add(lohnThead)

        With lohnThead
            .Cells.Add(New WebControls.TableHeaderCell() With {.Text = Labels.pt_availLicense_cunr})
            .Cells.Add(New WebControls.TableHeaderCell() With {.Text = Labels.pt_availLicense_key})
            ' Empty header over the button column keeps the header aligned with the four cells
            ' each data row adds.
            .Cells.Add(New WebControls.TableHeaderCell())
            .Cells.Add(New WebControls.TableHeaderCell() With {.Text = Labels.pt_availLicense_validUntil})
        End With

        For Each jkey In activePotentialActivationKeys
            'check if jkey is activated. This can references to other license
            'then we should not show this key
            Dim activation = jkey.PhoneIDs.Find(Function(x As JugglerKey.JugglerKeyPhoneID) x.PhoneId = licid)
            ' Skips keys with no PhoneIDs entry equal to licid, so keys linked only to other
            ' licenses are left out.
            If activation Is Nothing Then Continue For

            ' Test keys show the fully formatted code and their expiry time; other keys show the
            ' hidden format, an infinity entity and are never treated as expired. Example: a test
            ' key whose ValidUntil was yesterday gets expired = True, a disabled button with the
            ' expired caption, and a red validity cell.
            Dim LicenceText As String = IIf(jkey.IsTestKey, HelpersLicenseForm.Formatting.FormatCode(jkey.LicenseKey), HelpersLicenseForm.Formatting.FormatCodeHidden(jkey.LicenseKey))
            Dim validUntil As String = IIf(jkey.IsTestKey, Format(jkey.ValidUntil, "yyyy-MM-dd HH:mm"), "&infin;")
            Dim expired As Boolean = (jkey.IsTestKey) AndAlso (jkey.ValidUntil < Now)

            Dim tr = New WebControls.TableRow()
            tbl.Rows.Add(tr)

            With tr.Cells
                .Add(New WebControls.TableCell() With {.Text = jkey.CustomerNumber})
                .Add(New WebControls.TableCell() With {.Text = LicenceText})
            End With
            Dim tc = New WebControls.TableCell()
            tc.Controls.Add(AppendActivateButton(jkey.GUID, jkey.CustomerNumber, expired))
            tr.Cells.Add(tc)
            ' The " red" class is applied only to the validity cell of an expired test key; other
            ' rows get an empty class.
            tr.Cells.Add(New WebControls.TableCell With {.Text = validUntil, .CssClass = IIf(expired, " red", "")})

        Next
        Return tbl
    End Function
End Class
