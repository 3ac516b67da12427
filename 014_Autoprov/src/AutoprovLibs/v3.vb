Namespace AutoprovLibs.v3
    ''' <summary>
    ''' The partner Calranex: its customer number, its schemes with the software each one runs and
    ''' its known phone IDs, read from App_Data\calranex.xml
    ''' (&lt;Calranex CustomerNumber&gt;&lt;Scheme GUID SoftwareType/&gt;&lt;PhoneId licid/&gt;&lt;/Calranex&gt;).
    ''' </summary>
    Public Class Calranex
        ''' <summary>
        ''' The constructor parses these names from the SoftwareType attribute ignoring case, and
        ''' numeric text parses too. An unknown or missing name makes Enum.Parse throw out of the
        ''' constructor.
        ''' </summary>
        Public Enum SoftwareTypes
            none = 0
            Softphone = 1
            CalranexOfficeIntergration = 2
            OneSip = 3
        End Enum
        Public Class Scheme
            Public Property GUID As String
            Public Property SoftwareType As SoftwareTypes
        End Class
        Public Class PhoneId
            Public Property licid As String
        End Class

        Public Property CustomerNumber As String = ""
        Public Property Schemes As New List(Of Scheme)
        Public Property PhoneIds As New List(Of PhoneId)

        ''' <summary>
        ''' Without the file, CustomerNumber stays empty, the lists stay empty and IsCalranex is
        ''' always False. The file is read again on every construction. Only Scheme and PhoneId
        ''' elements directly under a root named Calranex are taken.
        ''' </summary>
        Public Sub New()
            Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App_Data", "calranex.xml")
            If Not IO.File.Exists(path) Then Return
            Dim doc As New Xml.XmlDocument
            doc.Load(path)
            CustomerNumber = doc.DocumentElement.GetAttribute("CustomerNumber")
            For Each n As Xml.XmlElement In doc.SelectNodes("/Calranex/Scheme")
                Schemes.Add(New Scheme With {.GUID = n.GetAttribute("GUID"), .SoftwareType = [Enum].Parse(GetType(SoftwareTypes), n.GetAttribute("SoftwareType"), True)})
            Next
            For Each n As Xml.XmlElement In doc.SelectNodes("/Calranex/PhoneId")
                PhoneIds.Add(New PhoneId With {.licid = n.GetAttribute("licid")})
            Next
        End Sub

        ''' <summary>
        ''' Exact, case-sensitive match on the GUID text as written in the file.
        ''' </summary>
        Public Function IsCalranex(schemeGUID As String) As Boolean
            Return Schemes.Exists(Function(x) x.GUID = schemeGUID)
        End Function
    End Class
End Namespace
