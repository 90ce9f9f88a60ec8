'------------------------------------------------------------------------------
' The client of the CRM web service as its web reference gives it: the operations that the
' add-in calls and the types they carry. Its Url comes from My.Settings.
'------------------------------------------------------------------------------
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace webref1

    ''' <summary>
    ''' Binds the client to the SOAP operations of the urn:crm namespace. Each method below posts
    ''' one operation through SoapHttpClientProtocol.Invoke and casts the first element of the
    ''' returned array, which holds the operation's result, to its declared type.
    ''' </summary>
    <WebServiceBinding(Name:="CrmServiceSoap", [Namespace]:="urn:crm")> _
    Public Class CrmService
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' The endpoint is read from the application settings, so moving the add-in to another
            ' server needs only a settings change. The shared client in DataAccess also gets a
            ' CookieContainer; without one, the session cookie that login receives would not go
            ' out with later calls.
            Me.Url = Global._ZALRAFEN.My.MySettings.Default.ZALRAFEN_webref1_CrmService
        End Sub

        <SoapDocumentMethod("urn:crm/login")> _
        Public Function login(ByVal user As String, ByVal password As String) As String
            Return CType(Me.Invoke("login", New Object() {user, password})(0), String)
        End Function

        <SoapDocumentMethod("urn:crm/getObjects")> _
        Public Function getObjects() As DescribeSObject()
            Return CType(Me.Invoke("getObjects", New Object() {})(0), DescribeSObject())
        End Function

        <SoapDocumentMethod("urn:crm/describeObject")> _
        Public Function describeObject(ByVal name As String) As DescribeSObject
            Return CType(Me.Invoke("describeObject", New Object() {name})(0), DescribeSObject)
        End Function

        <SoapDocumentMethod("urn:crm/query")> _
        Public Function query(ByVal objectName As String, ByVal fieldNames() As String) As sObject()
            ' fieldNames goes out in the caller's order, but DataAccess.mQuery fills each column
            ' by the fieldname that comes back, so the order of values inside a returned record
            ' does not matter to it.
            Return CType(Me.Invoke("query", New Object() {objectName, fieldNames})(0), sObject())
        End Function

        <SoapDocumentMethod("urn:crm/create")> _
        Public Function create(ByVal sObjects() As sObject) As String()
            ' Returns one ID per record sent, and FrmInput lists them in the order they arrive.
            ' update below works the same way.
            Return CType(Me.Invoke("create", New Object() {sObjects})(0), String())
        End Function

        <SoapDocumentMethod("urn:crm/update")> _
        Public Function update(ByVal sObjects() As sObject) As String()
            Return CType(Me.Invoke("update", New Object() {sObjects})(0), String())
        End Function
    End Class

    <XmlType([Namespace]:="urn:crm")> _
    Public Class DescribeSObject
        Public name As String
        Public label As String
        Public fields() As Field
    End Class

    <XmlType([Namespace]:="urn:crm")> _
    Public Class Field
        ''' <summary>
        ''' nameField is the key of a field: mQuery sends it to query and also uses it as the column
        ''' name of the result table.
        ''' </summary>
        Public nameField As String
        Public label As String
        Public selectable As Boolean
    End Class

    <XmlType([Namespace]:="urn:crm")> _
    Public Class sObject
        Public ID As String
        Public ObjectName As String
        Public fields() As sobjectField
    End Class

    <XmlType([Namespace]:="urn:crm")> _
    Public Class sobjectField
        Public fieldname As String
        ''' <summary>
        ''' Values travel as plain strings in both directions, so the sheet's cells reach the server
        ''' as text.
        ''' </summary>
        Public fieldvalue As String
    End Class
End Namespace
