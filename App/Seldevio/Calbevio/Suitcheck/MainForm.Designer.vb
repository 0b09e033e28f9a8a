Namespace Seldevio.Calbevio.Suitcheck
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private mainMenu As System.Windows.Forms.MainMenu
    Private menuFile As System.Windows.Forms.MenuItem
    Private menuFileNew As System.Windows.Forms.MenuItem
    Private menuFileOpen As System.Windows.Forms.MenuItem
    Private menuFileSeparator1 As System.Windows.Forms.MenuItem
    Private menuFilePrintPreview As System.Windows.Forms.MenuItem
    Private menuFilePrint As System.Windows.Forms.MenuItem
    Private menuFileSeparator2 As System.Windows.Forms.MenuItem
    Private menuFileExit As System.Windows.Forms.MenuItem
    Private menuTools As System.Windows.Forms.MenuItem
    Private menuToolsTesterDetails As System.Windows.Forms.MenuItem
    Private menuToolsCustomParameters As System.Windows.Forms.MenuItem
    Private menuHelp As System.Windows.Forms.MenuItem
    Private menuHelpContents As System.Windows.Forms.MenuItem
    Private menuHelpIndex As System.Windows.Forms.MenuItem
    Private menuHelpSearch As System.Windows.Forms.MenuItem
    Private menuHelpSeparator As System.Windows.Forms.MenuItem
    Private menuHelpAbout As System.Windows.Forms.MenuItem
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuFile = New System.Windows.Forms.MenuItem
        Me.menuFileNew = New System.Windows.Forms.MenuItem
        Me.menuFileOpen = New System.Windows.Forms.MenuItem
        Me.menuFileSeparator1 = New System.Windows.Forms.MenuItem
        Me.menuFilePrintPreview = New System.Windows.Forms.MenuItem
        Me.menuFilePrint = New System.Windows.Forms.MenuItem
        Me.menuFileSeparator2 = New System.Windows.Forms.MenuItem
        Me.menuFileExit = New System.Windows.Forms.MenuItem
        Me.menuTools = New System.Windows.Forms.MenuItem
        Me.menuToolsTesterDetails = New System.Windows.Forms.MenuItem
        Me.menuToolsCustomParameters = New System.Windows.Forms.MenuItem
        Me.menuHelp = New System.Windows.Forms.MenuItem
        Me.menuHelpContents = New System.Windows.Forms.MenuItem
        Me.menuHelpIndex = New System.Windows.Forms.MenuItem
        Me.menuHelpSearch = New System.Windows.Forms.MenuItem
        Me.menuHelpSeparator = New System.Windows.Forms.MenuItem
        Me.menuHelpAbout = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'mainMenu
        '
        Me.mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuFile, Me.menuTools, Me.menuHelp})
        '
        'menuFile
        '
        Me.menuFile.Index = 0
        Me.menuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuFileNew, Me.menuFileOpen, Me.menuFileSeparator1, Me.menuFilePrintPreview, Me.menuFilePrint, Me.menuFileSeparator2, Me.menuFileExit})
        Me.menuFile.Text = "&File"
        '
        'menuFileNew
        '
        Me.menuFileNew.Index = 0
        Me.menuFileNew.Text = "&New Test..."
        AddHandler Me.menuFileNew.Click, AddressOf Me.menuFileNew_Click
        '
        'menuFileOpen
        '
        Me.menuFileOpen.Index = 1
        Me.menuFileOpen.Text = "&Open..."
        AddHandler Me.menuFileOpen.Click, AddressOf Me.menuFileOpen_Click
        '
        'menuFileSeparator1
        '
        Me.menuFileSeparator1.Index = 2
        Me.menuFileSeparator1.Text = "-"
        '
        'menuFilePrintPreview
        '
        Me.menuFilePrintPreview.Index = 3
        Me.menuFilePrintPreview.Text = "Print Pre&view..."
        AddHandler Me.menuFilePrintPreview.Click, AddressOf Me.menuFilePrintPreview_Click
        '
        'menuFilePrint
        '
        Me.menuFilePrint.Index = 4
        Me.menuFilePrint.Text = "&Print..."
        AddHandler Me.menuFilePrint.Click, AddressOf Me.menuFilePrint_Click
        '
        'menuFileSeparator2
        '
        Me.menuFileSeparator2.Index = 5
        Me.menuFileSeparator2.Text = "-"
        '
        'menuFileExit
        '
        Me.menuFileExit.Index = 6
        Me.menuFileExit.Text = "E&xit"
        AddHandler Me.menuFileExit.Click, AddressOf Me.menuFileExit_Click
        '
        'menuTools
        '
        Me.menuTools.Index = 1
        Me.menuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuToolsTesterDetails, Me.menuToolsCustomParameters})
        Me.menuTools.Text = "&Tools"
        '
        'menuToolsTesterDetails
        '
        Me.menuToolsTesterDetails.Index = 0
        Me.menuToolsTesterDetails.Text = "Tester &Details"
        AddHandler Me.menuToolsTesterDetails.Click, AddressOf Me.menuToolsTesterDetails_Click
        '
        'menuToolsCustomParameters
        '
        Me.menuToolsCustomParameters.Index = 1
        Me.menuToolsCustomParameters.Text = "&Custom Parameters..."
        AddHandler Me.menuToolsCustomParameters.Click, AddressOf Me.menuToolsCustomParameters_Click
        '
        'menuHelp
        '
        Me.menuHelp.Index = 2
        Me.menuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuHelpContents, Me.menuHelpIndex, Me.menuHelpSearch, Me.menuHelpSeparator, Me.menuHelpAbout})
        Me.menuHelp.Text = "&Help"
        '
        'menuHelpContents
        '
        Me.menuHelpContents.Index = 0
        Me.menuHelpContents.Text = "&Contents"
        AddHandler Me.menuHelpContents.Click, AddressOf Me.menuHelpContents_Click
        '
        'menuHelpIndex
        '
        Me.menuHelpIndex.Index = 1
        Me.menuHelpIndex.Text = "&Index"
        AddHandler Me.menuHelpIndex.Click, AddressOf Me.menuHelpIndex_Click
        '
        'menuHelpSearch
        '
        Me.menuHelpSearch.Index = 2
        Me.menuHelpSearch.Text = "&Search"
        AddHandler Me.menuHelpSearch.Click, AddressOf Me.menuHelpSearch_Click
        '
        'menuHelpSeparator
        '
        Me.menuHelpSeparator.Index = 3
        Me.menuHelpSeparator.Text = "-"
        '
        'menuHelpAbout
        '
        Me.menuHelpAbout.Index = 4
        Me.menuHelpAbout.Text = "&About Suitcheck..."
        AddHandler Me.menuHelpAbout.Click, AddressOf Me.menuHelpAbout_Click
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.IsMdiContainer = True
        Me.Menu = Me.mainMenu
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Suitcheck"
        AddHandler Me.MdiChildActivate, AddressOf Me.MainForm_MdiChildActivate
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
