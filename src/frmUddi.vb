' A Windows Forms browser for a UDDI registry: the user picks an inquiry endpoint and types a
' name, and Submit runs either a business search or a tModel search against it. Each search
' replaces the tree's contents with its results and tags each service node or tModel node with its
' registry key. Selecting a tagged node that has no children yet fetches that key's details and
' adds them below it. Every call goes through the shared Inquire settings, which only Submit sets,
' so detail lookups reuse the endpoint chosen for the last search.
Imports Microsoft.Uddi
Imports Microsoft.Uddi.ServiceType

Partial Public Class frmUddi

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.trvUddi.HotTracking = True

        'Add any initialization after the InitializeComponent() call
        With Me.cboRegistry
            .Items.Add("http://uddi.microsoft.com/inquire")
            .Items.Add("http://test.uddi.microsoft.com/inquire")
            .Items.Add("http://www-3.ibm.com/services/uddi/inquiryapi")
            ' Preselecting the first entry keeps SelectedItem from being Nothing when Submit reads
            ' it.
            .SelectedIndex = 0
        End With

    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on its UI thread.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()

        Application.Run(New frmUddi)

    End Sub

#Region " Event Handlers "
    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click

        ' These shared settings are applied before every search, so each later Send in this form,
        ' including detail lookups, uses the anonymous mode and this endpoint.
        Inquire.AuthenticationMode = AuthenticationMode.Anonymous
        Inquire.Url = Me.cboRegistry.SelectedItem.ToString

        If Me.optBusName.Checked Then
            Call Me.find_business()
        Else
            Call Me.find_tmodel()
        End If

    End Sub

    Private Sub trvUddi_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvUddi.AfterSelect

        ' Only nodes holding a service or tModel key have a tag. Header, description and
        ' placeholder nodes stop here, and so does a node whose details are already shown.
        If Me.trvUddi.SelectedNode.Tag Is Nothing OrElse Me.trvUddi.SelectedNode.Nodes.Count > 0 Then
            Exit Sub
        End If

        ' The node's place tells the kind of key in its tag, whichever option is checked now:
        ' service nodes sit under a business's Services node, tModel nodes at the top.
        If Me.trvUddi.SelectedNode.Level > 0 Then
            Call Me.get_serviceDetail()
        Else
            Call Me.get_tmodelDetail()
        End If
    End Sub
#End Region

#Region " Search Business Name "
    Private Sub find_business()

        Dim bInfo As Business.BusinessInfo
        Dim sInfo As Service.ServiceInfo
        Dim find As New Microsoft.Uddi.FindBusiness
        Dim bList As Microsoft.Uddi.BusinessList
        Dim desc As Api.Description

        find.Name = Me.txtSearch.Text
        Try
            ' If the call fails, the message is shown and the tree keeps its previous contents.
            bList = find.Send
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' Begin update once the reply is in, so a failed call cannot leave the tree frozen
        Me.trvUddi.BeginUpdate()

        'Clear current nodes on tree
        Me.trvUddi.Nodes.Clear()

        ' Add syntax
        If bList.BusinessInfos.Count = 0 Then
            Me.trvUddi.Nodes.Add(New TreeNode("No Businesses were found"))
        Else
            ' Top-level nodes were just cleared and are added one per business in list order, so
            ' IndexOf(bInfo) is that business's node index; the third business, for example, is
            ' node 2.
            For Each bInfo In bList.BusinessInfos
                Me.trvUddi.Nodes.Add(New TreeNode(bInfo.Name))
                If bInfo.Descriptions.Count > 0 Then
                    Me.trvUddi.Nodes(bList.BusinessInfos.IndexOf(bInfo)).Nodes.Add(New TreeNode("Descriptions(" & bInfo.Descriptions.Count & ")"))
                    For Each desc In bInfo.Descriptions
                        ' Nodes(0) is the Descriptions node, because it is the first child added
                        ' to this business.
                        Me.trvUddi.Nodes(bList.BusinessInfos.IndexOf(bInfo)).Nodes(0).Nodes.Add(desc.Text)
                    Next
                End If
                If bInfo.ServiceInfos.Count > 0 Then
                    Me.trvUddi.Nodes(bList.BusinessInfos.IndexOf(bInfo)).Nodes.Add(New TreeNode("Services(" & bInfo.ServiceInfos.Count & ")"))
                    For Each sInfo In bInfo.ServiceInfos
                        ' LastNode is the Services node, since it was added after any Descriptions
                        ' node.
                        Me.trvUddi.Nodes(bList.BusinessInfos.IndexOf(bInfo)).LastNode.Nodes.Add(sInfo.Name)
                        ' Service names are added in list order, so the service's index picks its
                        ' node. This key tag is what lets AfterSelect fetch the service's details.
                        Me.trvUddi.Nodes(bList.BusinessInfos.IndexOf(bInfo)).LastNode.Nodes(bInfo.ServiceInfos.IndexOf(sInfo)).Tag = sInfo.ServiceKey
                    Next
                End If
            Next
        End If
        Me.trvUddi.EndUpdate()
    End Sub
#End Region

#Region " GetServiceDetail "
    Private Sub get_serviceDetail()


        Dim sDetail As Microsoft.Uddi.ServiceDetail
        Dim getServ As New Microsoft.Uddi.GetServiceDetail
        Dim bService As Service.BusinessService
        Dim bTemp As Binding.BindingTemplate
        Dim tiii As TModelInstanceInfo
        Dim tempNode, descNode, bindingNode As TreeNode
        Dim serviceDesc, bindingDesc As Api.Description

        'Set the key to query
        getServ.ServiceKeys.Add(Me.trvUddi.SelectedNode.Tag.ToString)
        Try
            ' Only the selected node's single key is sent, so at most one service is expected
            ' back.
            sDetail = getServ.Send
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' Add syntax
        For Each bService In sDetail.BusinessServices
            ' Unlike the search results, a Descriptions node is added even when the count is zero.
            descNode = New TreeNode("Descriptions(" & bService.Descriptions.Count & ")")
            For Each serviceDesc In bService.Descriptions
                descNode.Nodes.Add(serviceDesc.Text)
            Next
            Me.trvUddi.SelectedNode.Nodes.Add(descNode)

            bindingNode = New TreeNode()
            bindingNode.Text = "Bindings(" & bService.BindingTemplates.Count & ")"

            For Each bTemp In bService.BindingTemplates
                tempNode = New TreeNode
                For Each bindingDesc In bTemp.Descriptions
                    ' When a binding has several descriptions, the node keeps only the last one's
                    ' text; with none, its text stays empty.
                    tempNode.Text = bindingDesc.Text
                Next

                If Not bTemp.AccessPoint Is Nothing Then
                    tempNode.Nodes.Add(bTemp.AccessPoint.URLType.ToString)
                    ' Nodes(0) is the URL-type node, because it is the first child added to this
                    ' binding.
                    tempNode.Nodes(0).Nodes.Add(bTemp.AccessPoint.Text)
                End If

                If bTemp.TModelInstanceDetail.TModelInstanceInfos.Count > 0 Then
                    ' The Signatures node is added after the access point, so LastNode below
                    ' refers to it.
                    tempNode.Nodes.Add("Binding Signatures(" & bTemp.TModelInstanceDetail.TModelInstanceInfos.Count & ")")
                    For Each tiii In bTemp.TModelInstanceDetail.TModelInstanceInfos
                        tempNode.LastNode.Nodes.Add(tiii.TModelKey)
                    Next
                End If
                bindingNode.Nodes.Add(tempNode)
            Next
            ' Adding children here is what makes later selections of this service skip the lookup.
            Me.trvUddi.SelectedNode.Nodes.Add(bindingNode)
        Next
    End Sub
#End Region

#Region " Search tModel "

    Private Sub find_tmodel()
        Dim tInfo As ServiceType.TModelInfo
        Dim find As New Microsoft.Uddi.FindTModel
        Dim tList As TModelList

        find.Name = Me.txtSearch.Text

        Try
            ' On failure the tree keeps its previous contents.
            tList = find.Send
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        Me.trvUddi.BeginUpdate()

        Me.trvUddi.Nodes.Clear()

        If tList.TModelInfos.Count = 0 Then
            Me.trvUddi.Nodes.Add(New TreeNode("No tModels were found"))
        Else
            For Each tInfo In tList.TModelInfos
                Me.trvUddi.Nodes.Add(tInfo.Name)
                ' tModels are added in list order, so each one's index is its node index. The key
                ' tag marks the node for get_tmodelDetail, since it sits at level 0.
                Me.trvUddi.Nodes(tList.TModelInfos.IndexOf(tInfo)).Tag = tInfo.TModelKey
            Next

        End If

        Me.trvUddi.EndUpdate()

    End Sub

#End Region

#Region " GetTModelDetail "

    ''' <summary>
    ''' Queries the selected tModel's key and adds, for each tModel returned, a Descriptions node
    ''' and an Overview Document node as its children.
    ''' </summary>
    Private Sub get_tmodelDetail()
        Dim getDetail As New Microsoft.Uddi.GetTModelDetail
        Dim tDetail As Microsoft.Uddi.TModelDetail
        Dim tModel As ServiceType.TModel
        Dim descNode, docNode As TreeNode
        Dim docDesc, tModelDesc As Api.Description

        'Set the key to query
        getDetail.TModelKeys.Add(Me.trvUddi.SelectedNode.Tag.ToString)

        Try
            tDetail = getDetail.Send
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        'Add syntax 
        For Each tModel In tDetail.TModels

            descNode = New TreeNode("Descriptions(" & tModel.Descriptions.Count & ")")
            For Each tModelDesc In tModel.Descriptions
                descNode.Nodes.Add(tModelDesc.Text)
            Next
            docNode = New TreeNode("Overview Document")
            For Each docDesc In tModel.OverviewDoc.Descriptions
                docNode.Nodes.Add(docDesc.Text)
            Next
            ' The overview URL follows the document's descriptions as its last child.
            docNode.Nodes.Add(tModel.OverviewDoc.OverviewURL)
            Me.trvUddi.SelectedNode.Nodes.Add(descNode)
            Me.trvUddi.SelectedNode.Nodes.Add(docNode)

        Next

    End Sub
#End Region


End Class
