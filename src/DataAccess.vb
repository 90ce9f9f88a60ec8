' What the add-in's forms share: the one client of the CRM service (its cookies carry the session
' of a login to later calls), the object and fields of a query, its result in ds, and the records
' that 远程数据更新 sends.
Namespace Global.Crm_Ixlavel.DataAccess
    Public Module DataAccess
        Public mService As New _ZALRAFEN.webref1.CrmService With {.CookieContainer = New Net.CookieContainer}
        Public mRet As String
        Public ds As DataSet
        Public tab As _ZALRAFEN.webref1.DescribeSObject
        Public mFields() As _ZALRAFEN.webref1.Field
        Public mCurTab As String
        Public mnewobject() As _ZALRAFEN.webref1.sObject
        Public mupdateobject() As _ZALRAFEN.webref1.sObject

        ''' <summary>True when the service answers at its Url.</summary>
        Public Function mCheckOnline() As Boolean
            Try
                Net.WebRequest.Create(mService.Url).GetResponse().Close()
                Return True
            Catch ex As Net.WebException
                Return ex.Response IsNot Nothing
            End Try
        End Function

        Public Function mTrim(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString.Trim
        End Function

        ''' <summary>
        ''' Queries mFields of mCurTab into ds as the table "result": "id", then one column per field
        ''' named by its nameField.
        ''' </summary>
        Public Sub mQuery()
            Dim names = mFields.Select(Function(f) f.nameField).ToArray
            Dim tbl As New DataTable("result")
            tbl.Columns.Add("id")
            For Each n In names
                tbl.Columns.Add(n)
            Next
            For Each o In mService.query(mCurTab, names)
                Dim r = tbl.NewRow
                r("id") = o.ID
                For Each f In o.fields
                    r(f.fieldname) = f.fieldvalue
                Next
                tbl.Rows.Add(r)
            Next
            ds = New DataSet
            ds.Tables.Add(tbl)
        End Sub
    End Module
End Namespace
