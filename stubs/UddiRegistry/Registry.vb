' Stand-in UDDI registry: a small console program that answers the UDDI version 2 inquiry messages
' find_business, get_serviceDetail, find_tModel and get_tModelDetail from registry.xml, which lies
' beside it. It listens on the port given on its command line (8088 when none is given) and prints a
' line for each request: the URL that it was sent to and the message's name.
Imports System.IO
Imports System.Net
Imports <xmlns="urn:uddi-org:api_v2">
Imports <xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">

Module Registry
    Private ReadOnly Data As XElement = XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry.xml"))

    Sub Main(ByVal args As String())
        Dim port = If(args.Length > 0, args(0), "8088")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://+:" & port & "/")
        listener.Start()
        Console.WriteLine("Listening on port " & port)
        Do
            Dim context = listener.GetContext()
            Dim message = XElement.Load(context.Request.InputStream)...<soap:Body>.Elements().First()
            Console.WriteLine(context.Request.RawUrl & " " & message.Name.LocalName)
            context.Response.ContentType = "text/xml; charset=utf-8"
            Call <soap:Envelope><soap:Body><%= Answer(message) %></soap:Body></soap:Envelope>.Save(context.Response.OutputStream)
            context.Response.Close()
        Loop
    End Sub

    ' Computes the reply to one inquiry message from the data file. Keys match exactly, and a key
    ' that the data does not hold is left out.
    Private Function Answer(ByVal message As XElement) As XElement
        Select Case message.Name.LocalName
            Case "find_business"
                Return <businessList generic="2.0" truncated="false"><businessInfos>
                           <%= From entity In Data.<businessEntity> Where NameMatches(entity, message) Select
                               <businessInfo businessKey=<%= entity.@businessKey %>>
                                   <%= entity.<name> %><%= entity.<description> %>
                                   <serviceInfos><%= From service In entity...<businessService> Select
                                                     <serviceInfo serviceKey=<%= service.@serviceKey %> businessKey=<%= entity.@businessKey %>>
                                                         <%= service.<name> %>
                                                     </serviceInfo> %>
                                   </serviceInfos>
                               </businessInfo> %>
                       </businessInfos></businessList>
            Case "get_serviceDetail"
                Return <serviceDetail generic="2.0" truncated="false">
                           <%= From key In message.<serviceKey> Join service In Data...<businessService> On key.Value Equals service.@serviceKey Select service %>
                       </serviceDetail>
            Case "find_tModel"
                Return <tModelList generic="2.0" truncated="false"><tModelInfos>
                           <%= From model In Data.<tModel> Where NameMatches(model, message) Select
                               <tModelInfo tModelKey=<%= model.@tModelKey %>><%= model.<name> %></tModelInfo> %>
                       </tModelInfos></tModelList>
            Case "get_tModelDetail"
                Return <tModelDetail generic="2.0" truncated="false">
                           <%= From key In message.<tModelKey> Join model In Data.<tModel> On key.Value Equals model.@tModelKey Select model %>
                       </tModelDetail>
        End Select
        Return Nothing
    End Function

    ' A name matches as UDDI matches by default: it begins with the search term, whatever the case.
    Private Function NameMatches(ByVal item As XElement, ByVal message As XElement) As Boolean
        Return item.<name>.Any(Function(name) name.Value.StartsWith(message.<name>.Value, StringComparison.OrdinalIgnoreCase))
    End Function
End Module
