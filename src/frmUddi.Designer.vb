Partial Public Class frmUddi
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents optTModel As System.Windows.Forms.RadioButton
    Friend WithEvents optBusName As System.Windows.Forms.RadioButton
    Friend WithEvents ttUddi As System.Windows.Forms.ToolTip
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents trvUddi As System.Windows.Forms.TreeView
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents cboRegistry As System.Windows.Forms.ComboBox
    Friend WithEvents lblRegistry As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.cboRegistry = New System.Windows.Forms.ComboBox
        Me.btnSubmit = New System.Windows.Forms.Button
        Me.trvUddi = New System.Windows.Forms.TreeView
        Me.optBusName = New System.Windows.Forms.RadioButton
        Me.optTModel = New System.Windows.Forms.RadioButton
        Me.lblRegistry = New System.Windows.Forms.Label
        Me.lblSearch = New System.Windows.Forms.Label
        Me.ttUddi = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(72, 48)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(208, 20)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = "MiraLix"
        Me.ttUddi.SetToolTip(Me.txtSearch, "Type the search term here")
        '
        'cboRegistry
        '
        Me.cboRegistry.Location = New System.Drawing.Point(72, 16)
        Me.cboRegistry.Name = "cboRegistry"
        Me.cboRegistry.Size = New System.Drawing.Size(208, 21)
        Me.cboRegistry.TabIndex = 1
        Me.cboRegistry.Text = "cboRegistry"
        Me.ttUddi.SetToolTip(Me.cboRegistry, "Select the public registry to query")
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(358, 14)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(72, 24)
        Me.btnSubmit.TabIndex = 2
        Me.btnSubmit.Text = "&Submit"
        Me.ttUddi.SetToolTip(Me.btnSubmit, "Click to submit search term")
        '
        'trvUddi
        '
        Me.trvUddi.ImageIndex = -1
        Me.trvUddi.Location = New System.Drawing.Point(16, 88)
        Me.trvUddi.Name = "trvUddi"
        Me.trvUddi.SelectedImageIndex = -1
        Me.trvUddi.Size = New System.Drawing.Size(488, 296)
        Me.trvUddi.TabIndex = 3
        '
        'optBusName
        '
        Me.optBusName.Checked = True
        Me.optBusName.Location = New System.Drawing.Point(305, 51)
        Me.optBusName.Name = "optBusName"
        Me.optBusName.Size = New System.Drawing.Size(101, 16)
        Me.optBusName.TabIndex = 4
        Me.optBusName.TabStop = True
        Me.optBusName.Text = "Business Name"
        Me.ttUddi.SetToolTip(Me.optBusName, "Search business entities")
        '
        'optTModel
        '
        Me.optTModel.Location = New System.Drawing.Point(416, 51)
        Me.optTModel.Name = "optTModel"
        Me.optTModel.Size = New System.Drawing.Size(88, 16)
        Me.optTModel.TabIndex = 5
        Me.optTModel.Text = "tModel URN"
        '
        'lblRegistry
        '
        Me.lblRegistry.Location = New System.Drawing.Point(8, 18)
        Me.lblRegistry.Name = "lblRegistry"
        Me.lblRegistry.Size = New System.Drawing.Size(64, 16)
        Me.lblRegistry.TabIndex = 6
        Me.lblRegistry.Text = "Registry:"
        Me.lblRegistry.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSearch
        '
        Me.lblSearch.Location = New System.Drawing.Point(8, 50)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(64, 16)
        Me.lblSearch.TabIndex = 7
        Me.lblSearch.Text = "Search for:"
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmUddi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(520, 397)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSearch, Me.lblRegistry, Me.optTModel, Me.optBusName, Me.trvUddi, Me.btnSubmit, Me.cboRegistry, Me.txtSearch})
        Me.MaximizeBox = False
        Me.Name = "frmUddi"
        Me.Text = "UDDI Explorer - Visual Basic .NET Version Ported from Microsoft C# Code"
        Me.ttUddi.SetToolTip(Me, "Search tModels")
        Me.ResumeLayout(False)

    End Sub

End Class
