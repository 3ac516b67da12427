Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

<Collection("site")>
Public Class HelpersObnorelPublicTests

    <Fact>
    Public Sub SaveRow_InsertsUnderNewGuid_UpdatesByKey_AndWritesEnumsByColumnType()
        ' Checks three paths through SQL2.SaveRow in one pass. With the last flag True and an
        ' empty key value, it inserts a row and fills the GUID column with a new 32-character
        ' lowercase hex value. With False and the key of an existing row, it changes only the
        ' fields it is given. With False and a key that matches no row, it still inserts, under
        ' that key.
        Const table As String = "NinjaLicenses_Logs"
        ' The marker is the LicenseKey of every row this test writes, so the rows can be found and
        ' then deleted in the Finally block without touching other rows.
        Dim marker As String = Common.NewGUID(20)
        Try
            ' This call passes an ArrayList and the later calls pass a List(Of SQL2.FieldValue),
            ' so SaveRow is exercised with both kinds of list.
            Dim fields As New ArrayList From {
                New SQL2.FieldValue("LicenseKey", marker),
                New SQL2.FieldValue("PhoneId", "phone-1"),
                New SQL2.FieldValue("Reason", DayOfWeek.Tuesday),
                New SQL2.FieldValue("ReasonString", DayOfWeek.Tuesday)
            }
            Assert.True(SQL2.SaveRow(table, fields, "GUID", "", True))

            ' The new row's GUID is not known yet, so the row is found by its marker.
            Dim row As DataRow = SQL2.SELECT_ROW_FROM_TABLE(table, marker, "LicenseKey")
            Dim guid As String = CStr(row("GUID"))
            Assert.Matches("^[0-9a-f]{32}$", guid)
            ' The same enum value is written according to each column's type: DayOfWeek.Tuesday
            ' has the underlying value 2, which goes into the numeric Reason column, and its name
            ' goes into the text ReasonString column.
            Assert.Equal(2, CInt(row("Reason")))
            Assert.Equal("Tuesday", CStr(row("ReasonString")))

            ' Only PhoneId is passed. The checks below show that LicenseKey keeps its value and
            ' that the marker still counts one row, so the update added no second row.
            Assert.True(SQL2.SaveRow(table, New List(Of SQL2.FieldValue) From {New SQL2.FieldValue("PhoneId", "phone-2")}, "GUID", guid, False))
            row = SQL2.SELECT_ROW_FROM_TABLE(table, guid)
            Assert.Equal("phone-2", CStr(row("PhoneId")))
            Assert.Equal(marker, CStr(row("LicenseKey")))
            Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(table, String.Format("LicenseKey='{0}'", marker)))

            ' No row has this GUID yet, so the call with the insert flag False must add a row; the
            ' marker count then rises from 1 to 2.
            Dim givenGuid As String = Common.NewGUID(32)
            Assert.True(SQL2.SaveRow(table, New List(Of SQL2.FieldValue) From {New SQL2.FieldValue("LicenseKey", marker)}, "GUID", givenGuid, False))
            Assert.Equal(2, SQL2.SELECT_COUNT_FROM_TABLE(table, String.Format("LicenseKey='{0}'", marker)))
            Assert.NotNull(SQL2.SELECT_ROW_FROM_TABLE(table, givenGuid))
        Finally
            ' Deleting by marker removes both the first row and the one stored under givenGuid.
            SQL2.DELETE_FROM_TABLE(table, marker, "LicenseKey")
        End Try
    End Sub

    <Fact>
    Public Sub SerializeDataset_IsEncrypted_RoundTripsUnderItsKey_AndNotUnderAnother()
        Dim ds As New DataSet("Licensing")
        Dim dt As DataTable = ds.Tables.Add("Data")
        dt.Columns.Add("LicenseKey", GetType(String))
        dt.Columns.Add("Quantity", GetType(Integer))
        dt.Rows.Add("PLAINTEXT-KEY-4711", 3)

        Dim bytes As Byte() = Data.SerializeDataset(ds, False, "session-key")
        ' If the row were stored as plain text, the ASCII view of the bytes would contain the key.
        Assert.DoesNotContain("PLAINTEXT-KEY-4711", Encoding.ASCII.GetString(bytes))

        Dim back As DataSet = Data.DeserializeDataset(bytes, False, "session-key")
        Assert.Equal("PLAINTEXT-KEY-4711", CStr(back.Tables("Data").Rows(0)("LicenseKey")))
        Assert.Equal(3, CInt(back.Tables("Data").Rows(0)("Quantity")))

        ' Decrypting under a different key yields an empty Tables collection, not an exception.
        Assert.Empty(Data.DeserializeDataset(bytes, False, "other-key").Tables)
        Assert.Empty(Data.DeserializeDataset(Data.SerializeDataset(ds, True, "session-key"), True, "other-key").Tables)
    End Sub

    <Fact>
    Public Sub ResponseJSonObject_ReplacesTheResponseWithTheObjectAsJson()
        Dim output As New StringWriter
        ' The response writes into a StringWriter, so the exact body can be read back after the
        ' call.
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://localhost/license_register_phone.ashx", ""), New HttpResponse(output))
        Try
            ' The LicenseKey value holds a double quote, which must come out escaped as \" in the
            ' JSON.
            json.ResponseJSonObject(New With {.ResponseStatus = 9001, .Error = "", .LicenseKey = "a""b"})
            ' The writer holds only this JSON, with the properties in the order they are declared
            ' on the anonymous type.
            Assert.Equal("{""ResponseStatus"":9001,""Error"":"""",""LicenseKey"":""a\""b""}", output.ToString())
            Assert.Equal("application/json", HttpContext.Current.Response.ContentType)
        Finally
            ' HttpContext.Current is process-wide, so it is cleared even when an assertion fails.
            HttpContext.Current = Nothing
        End Try
    End Sub

End Class
