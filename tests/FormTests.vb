Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports Xunit

' Starts the stand-in registry on loopback and sends the program's requests to it through a proxy,
' as http_proxy does for the program.
Public Class RegistryServer
    Implements IDisposable

    ''' <summary>
    ''' Gets every non-empty line the registry process prints; the constructor takes the first line,
    ''' the listening notice, and after that each request adds its URL and message name, which
    ''' SubmitGoesToTheChosenRegistry reads.
    ''' </summary>
    Public ReadOnly Lines As New BlockingCollection(Of String)
    Private ReadOnly Server As Process

    Public Sub New()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UddiRegistry.exe")
        ' Output can be redirected only when UseShellExecute is False; port 8089 matches the proxy
        ' set below.
        Server = Process.Start(New ProcessStartInfo("mono", exe & " 8089") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler Server.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then Lines.Add(e.Data)
        Server.BeginOutputReadLine()
        ' Waits up to ten seconds for the listening notice so that no test posts before the
        ' listener has started; the result is not checked, so a slow start shows up later as
        ' failed requests.
        Lines.TryTake(Nothing, 10000)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:8089")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The registry loops forever, so it is ended by killing the process.
        Server.Kill()
    End Sub
End Class

' Drives frmUddi as the program builds it against the data in registry.xml.
Public Class FormTests
    Implements IClassFixture(Of RegistryServer)

    ''' <summary>
    ''' xUnit builds one RegistryServer for the whole class and passes it to each test's
    ''' constructor, so all tests share one process and one Lines queue.
    ''' </summary>
    Private ReadOnly Registry As RegistryServer

    Public Sub New(ByVal registry As RegistryServer)
        Me.Registry = registry
    End Sub

    ' Shows the form, checks the option and clicks Submit to search for the default term, MiraLix.
    Private Shared Function Search(ByVal optionName As String) As frmUddi
        Dim form As New frmUddi
        form.Show()
        ' Controls(name) searches only the form's direct children, so these lookups work only
        ' while the controls sit directly on the form.
        CType(form.Controls(optionName), RadioButton).Checked = True
        CType(form.Controls("btnSubmit"), Button).PerformClick()
        Return form
    End Function

    ' Runs the action while the registry can't be reached; tells whether a message box reported it.
    Private Shared Function Unreachable(ByVal action As Action) As Boolean
        ' Saved so that the Finally block can restore the working proxy.
        Dim proxy = WebRequest.DefaultWebProxy
        ' A Windows Forms timer ticks only while messages are pumped, so it runs while a modal box
        ' opened inside action waits; each 100 ms tick takes the last open form that is not a
        ' frmUddi as the report and closes it, which lets action return.
        Dim closer As New Timer With {.Interval = 100, .Enabled = True}
        Dim reported = False
        AddHandler closer.Tick, Sub()
                                    Dim box = Application.OpenForms(Application.OpenForms.Count - 1)
                                    If Not TypeOf box Is frmUddi Then reported = True : box.Close()
                                End Sub
        ' The tests expect this loopback proxy to refuse connections, so every request made inside
        ' action fails.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:1")
        Try
            action()
        Finally
            closer.Dispose()
            WebRequest.DefaultWebProxy = proxy
        End Try
        Return reported
    End Function

    Private Shared Function Texts(ByVal nodes As TreeNodeCollection) As String()
        ' Node captions at one level of the tree, in display order.
        Return nodes.Cast(Of TreeNode).Select(Function(node) node.Text).ToArray()
    End Function

    <Fact>
    Public Sub BusinessSearchShowsEachMatchingBusiness()
        Using form = Search("optBusName")
            Dim tree As TreeView = form.Controls("trvUddi")
            ' NameMatches is a case-insensitive prefix test, so both "MiraLix Software" and
            ' "Miralix Consulting" match the term MiraLix.
            Assert.Equal({"MiraLix Software", "Miralix Consulting"}, Texts(tree.Nodes))
            ' Each header caption carries the count of its children, e.g. Services(2) for two
            ' services.
            Assert.Equal({"Descriptions(1)", "Services(2)"}, Texts(tree.Nodes(0).Nodes))
            Assert.Equal({"Order and catalog services"}, Texts(tree.Nodes(0).Nodes(0).Nodes))
            Dim services = tree.Nodes(0).Nodes(1).Nodes
            Assert.Equal({"Order Service", "Catalog Service"}, Texts(services))
            ' A service node's Tag holds its serviceKey, which selecting the node later sends in
            ' get_serviceDetail.
            Assert.Equal("8d3c4b10-5a1e-4c2f-9b70-0a1c2e3f4101", services(0).Tag)
            Assert.Equal("8d3c4b10-5a1e-4c2f-9b70-0a1c2e3f4102", services(1).Tag)
            ' The second business has no services, and the expected tree shows no Services header
            ' for it.
            Assert.Equal({"Descriptions(1)"}, Texts(tree.Nodes(1).Nodes))

            ' A tree left inside BeginUpdate lays out no new node.
            Dim submit As Button = form.Controls("btnSubmit")
            ' A failed submit must report the error and still leave the tree able to show the next
            ' result, which the successful submit and the IsVisible check then test.
            Assert.True(Unreachable(AddressOf submit.PerformClick))
            submit.PerformClick()
            Assert.True(tree.Nodes(1).IsVisible)

            form.Controls("txtSearch").Text = "Contoso"
            submit.PerformClick()
            ' A term that matches nothing is expected to give a single placeholder node.
            Assert.Equal({"No Businesses were found"}, Texts(tree.Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub TModelSearchShowsEachMatchingTModel()
        Using form = Search("optTModel")
            Dim tree As TreeView = form.Controls("trvUddi")
            Assert.Equal({"MiraLix-com:orders", "MiraLix-com:catalog"}, Texts(tree.Nodes))
            ' A tModel node's Tag holds its tModelKey, including the uuid: prefix.
            Assert.Equal("uuid:6e1f2a30-7b4c-4d5e-8f60-1b2c3d4e5001", tree.Nodes(0).Tag)
            Assert.Equal("uuid:6e1f2a30-7b4c-4d5e-8f60-1b2c3d4e5002", tree.Nodes(1).Tag)

            Dim submit As Button = form.Controls("btnSubmit")
            Assert.True(Unreachable(AddressOf submit.PerformClick))
            submit.PerformClick()
            Assert.True(tree.Nodes(1).IsVisible)

            form.Controls("txtSearch").Text = "Contoso"
            submit.PerformClick()
            Assert.Equal({"No tModels were found"}, Texts(tree.Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub SubmitGoesToTheChosenRegistry()
        Using form As New frmUddi
            form.Show()
            Dim registryList As ComboBox = form.Controls("cboRegistry")
            ' Index 1 picks the second registry in the list.
            registryList.SelectedIndex = 1
            ' Empties the queue so that the next line can come only from this submit.
            While Registry.Lines.TryTake(Nothing)
            End While
            CType(form.Controls("btnSubmit"), Button).PerformClick()
            Dim line As String = Nothing
            Assert.True(Registry.Lines.TryTake(line, 10000))
            ' Because the request goes through the proxy, RawUrl is the absolute URL, which must
            ' equal the chosen list item.
            Assert.Equal(registryList.Items(1) & " find_business", line)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingAServiceShowsItsDetails()
        Using form = Search("optBusName")
            Dim tree As TreeView = form.Controls("trvUddi")
            Dim services = tree.Nodes(0).Nodes(1).Nodes
            ' A failed load must not mark the node as loaded, since the same node is selected
            ' again below and must then fill in.
            Assert.True(Unreachable(Sub() tree.SelectedNode = services(1)))
            tree.SelectedNode = services(0)
            ' Selecting a service node adds its Descriptions and Bindings headers beneath it.
            Assert.Equal({"Descriptions(2)", "Bindings(2)"}, Texts(services(0).Nodes))
            Assert.Equal({"Takes orders", "Reports the state of an order"}, Texts(services(0).Nodes(0).Nodes))
            Assert.Equal({"SOAP endpoint", "Mail endpoint"}, Texts(services(0).Nodes(1).Nodes))
            Dim binding = services(0).Nodes(1).Nodes(0)
            ' A binding shows the URLType name of its access point, then a header listing the
            ' tModel keys of its instance infos.
            Assert.Equal({"Http", "Binding Signatures(2)"}, Texts(binding.Nodes))
            Assert.Equal({"http://orders.example.com/soap"}, Texts(binding.Nodes(0).Nodes))
            Assert.Equal({"uuid:6e1f2a30-7b4c-4d5e-8f60-1b2c3d4e5001", "uuid:6e1f2a30-7b4c-4d5e-8f60-1b2c3d4e5002"}, Texts(binding.Nodes(1).Nodes))

            ' The node, not the option checked now, tells the kind of key.
            CType(form.Controls("optTModel"), RadioButton).Checked = True
            tree.SelectedNode = services(1)
            ' An empty description list still gets a header, here Descriptions(0).
            Assert.Equal({"Descriptions(0)", "Bindings(2)"}, Texts(services(1).Nodes))
            binding = services(1).Nodes(1).Nodes(0)
            Assert.Equal({"Https", "Binding Signatures(1)"}, Texts(binding.Nodes))
            Assert.Equal({"https://catalog.example.com/soap"}, Texts(binding.Nodes(0).Nodes))
            ' A hosting redirector binding has no access point.
            binding = services(1).Nodes(1).Nodes(1)
            ' Without an access point the binding shows no URL type node.
            Assert.Equal({"Binding Signatures(1)"}, Texts(binding.Nodes))
            Assert.Equal({"uuid:6e1f2a30-7b4c-4d5e-8f60-1b2c3d4e5002"}, Texts(binding.Nodes(0).Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingATModelShowsItsDetails()
        Using form = Search("optTModel")
            Dim tree As TreeView = form.Controls("trvUddi")
            Assert.True(Unreachable(Sub() tree.SelectedNode = tree.Nodes(1)))
            tree.SelectedNode = tree.Nodes(0)
            Assert.Equal({"Descriptions(2)", "Overview Document"}, Texts(tree.Nodes(0).Nodes))
            Assert.Equal({"Order interface", "WSDL description of the order service"}, Texts(tree.Nodes(0).Nodes(0).Nodes))
            ' The overview document node lists its description, then its overview URL.
            Assert.Equal({"The order service's WSDL", "http://orders.example.com/orders.wsdl"}, Texts(tree.Nodes(0).Nodes(1).Nodes))

            ' Switching the option must not change how a tModel node is loaded.
            CType(form.Controls("optBusName"), RadioButton).Checked = True
            tree.SelectedNode = tree.Nodes(1)
            Assert.Equal({"Descriptions(0)", "Overview Document"}, Texts(tree.Nodes(1).Nodes))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingAHeaderAddsNothing()
        Using form = Search("optBusName")
            Dim tree As TreeView = form.Controls("trvUddi")
            Dim headers = tree.Nodes(0).Nodes
            ' Selecting the header nodes under a business must not start a detail request.
            tree.SelectedNode = headers(0)
            tree.SelectedNode = headers(1)
            ' The Descriptions header keeps only the one description it was built with.
            Assert.Equal(1, headers(0).Nodes.Count)
            ' The service nodes under the Services header stay empty, because only selecting a
            ' service node itself loads its details.
            Assert.Equal(0, headers(1).Nodes(0).Nodes.Count + headers(1).Nodes(1).Nodes.Count)
        End Using
    End Sub
End Class
