' Stand-in for the Microsoft.Uddi client library, which no package registry serves. It holds only the
' members that frmUddi calls. Each Send posts a UDDI version 2 inquiry message in a SOAP 1.1 envelope to
' Inquire.Url over HTTP and builds its result from the registry's reply.
Imports System.Net
Imports <xmlns="urn:uddi-org:api_v2">
Imports <xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">

''' <summary>
''' Each request class turns its properties into a UDDI inquiry element and passes it to
''' Inquire.Send. Send wraps the element in a SOAP envelope, posts it to Inquire.Url and returns the
''' first element of the reply's body. The matching result class's Friend constructor then reads
''' that element with XML axis properties into nested lists. An element missing from the reply gives
''' an empty list, or Nothing for a name or text read through Value.
''' </summary>
Public Enum AuthenticationMode
    Anonymous
End Enum

Public Enum URLType
    Mailto
    Http
    Https
    Ftp
    Fax
    Phone
    Other
End Enum

Public Class Inquire
    Public Shared Property Url As String
    Public Shared Property AuthenticationMode As AuthenticationMode

    ' Posts the message and returns the reply element from the SOAP body.
    Friend Shared Function Send(ByVal message As XElement) As XElement
        Dim request As HttpWebRequest = WebRequest.Create(Url)
        request.Method = "POST"
        request.ContentType = "text/xml; charset=utf-8"
        request.Headers.Add("SOAPAction", """""")
        Using stream = request.GetRequestStream()
            Call <soap:Envelope><soap:Body><%= message %></soap:Body></soap:Envelope>.Save(stream)
        End Using
        Using response = request.GetResponse(), stream = response.GetResponseStream()
            Return XElement.Load(stream)...<soap:Body>.Elements().First()
        End Using
    End Function
End Class

Public Class FindBusiness
    Public Property Name As String

    Public Function Send() As BusinessList
        Return New BusinessList(Inquire.Send(<find_business generic="2.0"><name><%= Name %></name></find_business>))
    End Function
End Class

Public Class BusinessList
    Public ReadOnly Property BusinessInfos As List(Of Business.BusinessInfo)

    Friend Sub New(ByVal reply As XElement)
        BusinessInfos = reply.<businessInfos>.<businessInfo>.Select(Function(e) New Business.BusinessInfo(e)).ToList()
    End Sub
End Class

Public Class GetServiceDetail
    Public ReadOnly Property ServiceKeys As New List(Of String)

    Public Function Send() As ServiceDetail
        Return New ServiceDetail(Inquire.Send(<get_serviceDetail generic="2.0"><%= From key In ServiceKeys Select <serviceKey><%= key %></serviceKey> %></get_serviceDetail>))
    End Function
End Class

Public Class ServiceDetail
    Public ReadOnly Property BusinessServices As List(Of Service.BusinessService)

    Friend Sub New(ByVal reply As XElement)
        BusinessServices = reply.<businessService>.Select(Function(e) New Service.BusinessService(e)).ToList()
    End Sub
End Class

Public Class FindTModel
    Public Property Name As String

    Public Function Send() As TModelList
        Return New TModelList(Inquire.Send(<find_tModel generic="2.0"><name><%= Name %></name></find_tModel>))
    End Function
End Class

Public Class TModelList
    Public ReadOnly Property TModelInfos As List(Of ServiceType.TModelInfo)

    Friend Sub New(ByVal reply As XElement)
        TModelInfos = reply.<tModelInfos>.<tModelInfo>.Select(Function(e) New ServiceType.TModelInfo(e)).ToList()
    End Sub
End Class

Public Class GetTModelDetail
    Public ReadOnly Property TModelKeys As New List(Of String)

    Public Function Send() As TModelDetail
        Return New TModelDetail(Inquire.Send(<get_tModelDetail generic="2.0"><%= From key In TModelKeys Select <tModelKey><%= key %></tModelKey> %></get_tModelDetail>))
    End Function
End Class

Public Class TModelDetail
    Public ReadOnly Property TModels As List(Of ServiceType.TModel)

    Friend Sub New(ByVal reply As XElement)
        TModels = reply.<tModel>.Select(Function(e) New ServiceType.TModel(e)).ToList()
    End Sub
End Class

Public Class TModelInstanceInfo
    Public ReadOnly Property TModelKey As String

    Friend Sub New(ByVal info As XElement)
        TModelKey = info.@tModelKey
    End Sub
End Class

Namespace Api
    Public Class Description
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal description As XElement)
            Text = description.Value
        End Sub

        ' The description elements directly under the given elements.
        Friend Shared Function ListOf(ByVal parents As IEnumerable(Of XElement)) As List(Of Description)
            Return parents.<description>.Select(Function(e) New Description(e)).ToList()
        End Function
    End Class
End Namespace

Namespace Business
    Public Class BusinessInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property Descriptions As List(Of Api.Description)
        Public ReadOnly Property ServiceInfos As List(Of Service.ServiceInfo)

        Friend Sub New(ByVal info As XElement)
            Name = info.<name>.Value
            Descriptions = Api.Description.ListOf({info})
            ServiceInfos = info.<serviceInfos>.<serviceInfo>.Select(Function(e) New Service.ServiceInfo(e)).ToList()
        End Sub
    End Class
End Namespace

Namespace Service
    Public Class ServiceInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property ServiceKey As String

        Friend Sub New(ByVal info As XElement)
            Name = info.<name>.Value
            ServiceKey = info.@serviceKey
        End Sub
    End Class

    Public Class BusinessService
        Public ReadOnly Property Descriptions As List(Of Api.Description)
        Public ReadOnly Property BindingTemplates As List(Of Binding.BindingTemplate)

        Friend Sub New(ByVal service As XElement)
            Descriptions = Api.Description.ListOf({service})
            BindingTemplates = service.<bindingTemplates>.<bindingTemplate>.Select(Function(e) New Binding.BindingTemplate(e)).ToList()
        End Sub
    End Class
End Namespace

Namespace Binding
    Public Class BindingTemplate
        Public ReadOnly Property Descriptions As List(Of Api.Description)
        Public ReadOnly Property AccessPoint As AccessPoint
        Public ReadOnly Property TModelInstanceDetail As TModelInstanceDetail

        Friend Sub New(ByVal template As XElement)
            Descriptions = Api.Description.ListOf({template})
            AccessPoint = template.<accessPoint>.Select(Function(e) New AccessPoint(e)).FirstOrDefault()
            TModelInstanceDetail = New TModelInstanceDetail(template.<tModelInstanceDetails>)
        End Sub
    End Class

    Public Class AccessPoint
        Public ReadOnly Property URLType As URLType
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal point As XElement)
            URLType = [Enum].Parse(GetType(URLType), point.@URLType, True)
            Text = point.Value
        End Sub
    End Class

    Public Class TModelInstanceDetail
        Public ReadOnly Property TModelInstanceInfos As List(Of TModelInstanceInfo)

        Friend Sub New(ByVal details As IEnumerable(Of XElement))
            TModelInstanceInfos = details.<tModelInstanceInfo>.Select(Function(e) New TModelInstanceInfo(e)).ToList()
        End Sub
    End Class
End Namespace

Namespace ServiceType
    Public Class TModelInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property TModelKey As String

        Friend Sub New(ByVal info As XElement)
            Name = info.<name>.Value
            TModelKey = info.@tModelKey
        End Sub
    End Class

    Public Class TModel
        Public ReadOnly Property Descriptions As List(Of Api.Description)
        Public ReadOnly Property OverviewDoc As OverviewDoc

        Friend Sub New(ByVal model As XElement)
            Descriptions = Api.Description.ListOf({model})
            OverviewDoc = New OverviewDoc(model.<overviewDoc>)
        End Sub
    End Class

    Public Class OverviewDoc
        Public ReadOnly Property Descriptions As List(Of Api.Description)
        Public ReadOnly Property OverviewURL As String

        Friend Sub New(ByVal doc As IEnumerable(Of XElement))
            Descriptions = Api.Description.ListOf(doc)
            OverviewURL = doc.<overviewURL>.Value
        End Sub
    End Class
End Namespace
