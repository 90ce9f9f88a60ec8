' Stand-in for the CRM web service: a SOAP 1.1 server on HttpListener at 127.0.0.1 that answers the
' operations of the add-in's webref1 client from data.xml beside it. Changes last while it runs.
Imports System.Net
Imports <xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">
Imports <xmlns:c="urn:crm">

Public Module CrmServer
    Private mListener As HttpListener
    Private mData As XElement
    Private ReadOnly mSessions As New HashSet(Of String)

    ''' <summary>The port comes from the first argument; 8731 is the client's default.</summary>
    Sub Main(ByVal args() As String)
        Start(If(args.Length > 0, CInt(args(0)), 8731))
        Console.WriteLine("CRM service stand-in on http://127.0.0.1:" & If(args.Length > 0, args(0), "8731") & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Loads data.xml afresh and serves on a background thread.</summary>
    Public Sub Start(ByVal port As Integer)
        mData = XElement.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"))
        mSessions.Clear()
        mListener = New HttpListener
        mListener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        mListener.Start()
        Dim listener = mListener
        Call New Threading.Thread(Sub() mServe(listener)) With {.IsBackground = True}.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Close()
    End Sub

    Private Sub mServe(ByVal listener As HttpListener)
        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim reply As XElement
            Try
                If ctx.Request.HttpMethod <> "POST" Then
                    reply = <service>CRM web service stand-in</service>
                Else
                    Dim op = XElement.Load(ctx.Request.InputStream).<soap:Body>.Elements().First()
                    Dim result = mAnswer(op, ctx)
                    reply = <soap:Envelope><soap:Body><%= New XElement(op.Name.ToString & "Response", result) %></soap:Body></soap:Envelope>
                End If
            Catch ex As Exception
                ctx.Response.StatusCode = 500
                reply = <soap:Envelope><soap:Body><soap:Fault><faultcode>soap:Client</faultcode><faultstring><%= ex.Message %></faultstring></soap:Fault></soap:Body></soap:Envelope>
            End Try
            Dim bytes = Text.Encoding.UTF8.GetBytes(reply.ToString())
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub

    ''' <summary>Runs one operation; every one but login needs the session cookie of a login.</summary>
    Private Function mAnswer(ByVal op As XElement, ByVal ctx As HttpListenerContext) As XElement
        Dim name = op.Name.LocalName
        If name = "login" Then
            If Not mData.<user>.Any(Function(u) u.@name = op.<c:user>.Value AndAlso u.@password = op.<c:password>.Value) Then
                Throw New InvalidOperationException("用户名或密码错误")
            End If
            Dim sid = Guid.NewGuid().ToString()
            mSessions.Add(sid)
            ctx.Response.SetCookie(New Cookie("sid", sid))
            Return <c:loginResult><%= sid %></c:loginResult>
        End If
        If ctx.Request.Cookies("sid") Is Nothing OrElse Not mSessions.Contains(ctx.Request.Cookies("sid").Value) Then
            Throw New InvalidOperationException("未登陆")
        End If
        Select Case name
            Case "getObjects"
                Return <c:getObjectsResult><%= From o In mData.<object> Select <c:DescribeSObject><c:name><%= o.@name %></c:name><c:label><%= o.@label %></c:label></c:DescribeSObject> %></c:getObjectsResult>
            Case "describeObject"
                Dim o = mObject(op.<c:name>.Value)
                Return <c:describeObjectResult><c:name><%= o.@name %></c:name><c:label><%= o.@label %></c:label>
                           <c:fields><%= From f In o.<field> Select <c:Field><c:nameField><%= f.@name %></c:nameField><c:label><%= f.@label %></c:label><c:selectable><%= f.@selectable %></c:selectable></c:Field> %></c:fields>
                       </c:describeObjectResult>
            Case "query"
                Dim o = mObject(op.<c:objectName>.Value)
                Dim names = op.<c:fieldNames>.<c:string>.Select(Function(n) mField(o, n.Value)).ToArray()
                Return <c:queryResult><%= From r In o.<record> Select
                                          <c:sObject><c:ID><%= r.@id %></c:ID><c:ObjectName><%= o.@name %></c:ObjectName>
                                              <c:fields><%= From n In names Select <c:sobjectField><c:fieldname><%= n %></c:fieldname><c:fieldvalue><%= r.Attribute(n)?.Value %></c:fieldvalue></c:sobjectField> %></c:fields>
                                          </c:sObject> %></c:queryResult>
            Case "create", "update"
                Dim ids As New List(Of String)
                For Each s In op.<c:sObjects>.<c:sObject>
                    Dim o = mObject(s.<c:ObjectName>.Value)
                    Dim rec = o.<record>.FirstOrDefault(Function(r) String.Equals(r.@id, s.<c:ID>.Value, StringComparison.OrdinalIgnoreCase))
                    If name = "create" Then
                        rec = <record id=<%= o.<record>.Select(Function(r) CInt(r.@id)).DefaultIfEmpty(0).Max() + 1 %>/>
                        o.Add(rec)
                    ElseIf rec Is Nothing Then
                        Throw New InvalidOperationException("记录不存在: " & s.<c:ID>.Value)
                    End If
                    For Each f In s.<c:fields>.<c:sobjectField>
                        rec.SetAttributeValue(mField(o, f.<c:fieldname>.Value), f.<c:fieldvalue>.Value)
                    Next
                    ids.Add(rec.@id)
                Next
                Return New XElement(op.Name.ToString & "Result", From i In ids Select <c:string><%= i %></c:string>)
        End Select
        Throw New InvalidOperationException("未知操作: " & name)
    End Function

    Private Function mObject(ByVal name As String) As XElement
        mObject = mData.<object>.FirstOrDefault(Function(o) o.@name = name)
        If mObject Is Nothing Then Throw New InvalidOperationException("对象不存在: " & name)
    End Function

    Private Function mField(ByVal obj As XElement, ByVal name As String) As String
        If Not obj.<field>.Any(Function(f) f.@name = name) Then Throw New InvalidOperationException("字段不存在: " & name)
        Return name
    End Function
End Module
