Namespace Seldevio.Calbevio.Suitcheck
Partial Class DisplayForm
    Inherits System.Windows.Forms.Form

    'Overridden Dispose.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            notesForm.Dispose()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private imageList As System.Windows.Forms.ImageList
    Private statusBar As System.Windows.Forms.StatusBar
    Private statusPanelDate As System.Windows.Forms.StatusBarPanel
    Private panelGrid As System.Windows.Forms.GroupBox
    Private panelGraph As System.Windows.Forms.Panel
    Private statusPanelStart As System.Windows.Forms.StatusBarPanel
    Private statusPanelAbort As System.Windows.Forms.StatusBarPanel
    Private statusPanelSpacer As System.Windows.Forms.StatusBarPanel
    Private printDoc As System.Drawing.Printing.PrintDocument
    Private statusPanelStatus As System.Windows.Forms.StatusBarPanel
    Private components As System.ComponentModel.IContainer

    'Form initialization methods

    ' The mandatory initializations required.
    Private Sub InitializeComponent()
        'Initialize components in the form
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DisplayForm))
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.statusBar = New System.Windows.Forms.StatusBar
        Me.statusPanelSpacer = New System.Windows.Forms.StatusBarPanel
        Me.statusPanelStart = New System.Windows.Forms.StatusBarPanel
        Me.statusPanelAbort = New System.Windows.Forms.StatusBarPanel
        Me.statusPanelDate = New System.Windows.Forms.StatusBarPanel
        Me.statusPanelStatus = New System.Windows.Forms.StatusBarPanel
        Me.panelGrid = New System.Windows.Forms.GroupBox
        Me.panelGraph = New System.Windows.Forms.Panel
        Me.printDoc = New System.Drawing.Printing.PrintDocument
        CType(Me.statusPanelSpacer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusPanelStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusPanelAbort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusPanelDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusPanelStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'imageList
        '
        Me.imageList.ImageStream = CType(resources.GetObject("lq.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Teal
        Me.imageList.Images.SetKeyName(0, "")
        Me.imageList.Images.SetKeyName(1, "")
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(2, 230)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.statusPanelSpacer, Me.statusPanelStart, Me.statusPanelAbort, Me.statusPanelDate, Me.statusPanelStatus})
        Me.statusBar.ShowPanels = True
        Me.statusBar.Size = New System.Drawing.Size(404, 22)
        Me.statusBar.TabIndex = 2
        AddHandler Me.statusBar.MouseLeave, AddressOf Me.StatusBar_MouseLeave
        '
        'statusPanelSpacer
        '
        Me.statusPanelSpacer.MinWidth = 1
        Me.statusPanelSpacer.Name = "statusPanelSpacer"
        Me.statusPanelSpacer.Width = 1
        '
        'statusPanelStart
        '
        Me.statusPanelStart.Icon = CType(resources.GetObject("lv.Icon"), System.Drawing.Icon)
        Me.statusPanelStart.MinWidth = 0
        Me.statusPanelStart.Name = "statusPanelStart"
        Me.statusPanelStart.Text = "Start"
        Me.statusPanelStart.ToolTipText = "Start Logging Test Result"
        Me.statusPanelStart.Width = 117
        '
        'statusPanelAbort
        '
        Me.statusPanelAbort.Icon = CType(resources.GetObject("statusUnit.Icon"), System.Drawing.Icon)
        Me.statusPanelAbort.MinWidth = 0
        Me.statusPanelAbort.Name = "statusPanelAbort"
        Me.statusPanelAbort.Text = "Abort"
        Me.statusPanelAbort.ToolTipText = "Abort Test"
        Me.statusPanelAbort.Width = 117
        '
        'statusPanelDate
        '
        Me.statusPanelDate.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.statusPanelDate.Name = "statusPanelDate"
        Me.statusPanelDate.Text = "Status here"
        Me.statusPanelDate.Width = 111
        '
        'statusPanelStatus
        '
        Me.statusPanelStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.statusPanelStatus.Name = "statusPanelStatus"
        Me.statusPanelStatus.ToolTipText = "Current time"
        Me.statusPanelStatus.Width = 41
        '
        'panelGrid
        '
        Me.panelGrid.Controls.Add(Me.panelGraph)
        Me.panelGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelGrid.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.panelGrid.Location = New System.Drawing.Point(2, 2)
        Me.panelGrid.Name = "panelGrid"
        Me.panelGrid.Size = New System.Drawing.Size(404, 228)
        Me.panelGrid.TabIndex = 5
        Me.panelGrid.TabStop = False
        Me.panelGrid.Text = "Test Result:"
        '
        'panelGraph
        '
        Me.panelGraph.BackColor = System.Drawing.Color.Transparent
        Me.panelGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelGraph.Location = New System.Drawing.Point(3, 16)
        Me.panelGraph.Name = "panelGraph"
        Me.panelGraph.Padding = New System.Windows.Forms.Padding(1)
        Me.panelGraph.Size = New System.Drawing.Size(398, 209)
        Me.panelGraph.TabIndex = 0
        '
        'printDoc
        '
        Me.printDoc.DocumentName = "Suit Tester Test Result"
        AddHandler Me.printDoc.PrintPage, AddressOf Me.OnPrintPage
        '
        'DisplayForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 254)
        Me.Controls.Add(Me.panelGrid)
        Me.Controls.Add(Me.statusBar)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(350, 200)
        Me.Name = "DisplayForm"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Text = "Suitcheck"
        AddHandler Me.Closed, AddressOf Me.OnClose
        AddHandler Me.Activated, AddressOf Me.OnActivated
        AddHandler Me.VisibleChanged, AddressOf Me.OnVisibleChanged
        AddHandler Me.Closing, AddressOf Me.OnClosing
        AddHandler Me.Resize, AddressOf Me.OnResize
        CType(Me.statusPanelSpacer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusPanelStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusPanelAbort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusPanelDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusPanelStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
