Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Public WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Public WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents C1FlexGrid1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem

    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem25 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ImageList2 = New System.Windows.Forms.ImageList()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.C1FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ImageList3 = New System.Windows.Forms.ImageList()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.Timer2 = New System.Windows.Forms.Timer()
        Me.MenuItem26 = New System.Windows.Forms.MenuItem()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem4)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem6)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItem22)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem21)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.Text = "Datei"
        '
        'MenuItem22
        '
        Me.MenuItem22.Text = "per IR empfangen"
        '
        'MenuItem21
        '
        Me.MenuItem21.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Beenden"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Windows beenden"
        '
        'MenuItem4
        '
        Me.MenuItem4.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem12)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem25)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem26)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem4.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem4.Text = "Ansicht"
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "Kategorien..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = "-"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "Aktualisieren"
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = "Tabelle/Liste"
        '
        'MenuItem25
        '
        Me.MenuItem25.Text = "Monatsübersicht..."
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "-"
        '
        'MenuItem14
        '
        Me.MenuItem14.MenuItems.Add(Me.MenuItem16)
        Me.MenuItem14.MenuItems.Add(Me.MenuItem23)
        Me.MenuItem14.MenuItems.Add(Me.MenuItem24)
        Me.MenuItem14.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem14.MenuItems.Add(Me.MenuItem18)
        Me.MenuItem14.MenuItems.Add(Me.MenuItem19)
        Me.MenuItem14.MenuItems.Add(Me.MenuItem20)
        Me.MenuItem14.Text = "Schrift"
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = "4"
        '
        'MenuItem23
        '
        Me.MenuItem23.Text = "5"
        '
        'MenuItem24
        '
        Me.MenuItem24.Text = "6"
        '
        'MenuItem17
        '
        Me.MenuItem17.Text = "7"
        '
        'MenuItem18
        '
        Me.MenuItem18.Text = "9"
        '
        'MenuItem19
        '
        Me.MenuItem19.Text = "12"
        '
        'MenuItem20
        '
        Me.MenuItem20.Text = "16"
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = "Suchen"
        '
        'MenuItem6
        '
        Me.MenuItem6.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem6.Text = "Hilfe"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "Info"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "eMail (online)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "Internet"
        '
        'ImageList1
        '
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList1.ImageSize = New System.Drawing.Size(12, 12)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(0, 252)
        Me.Label1.Size = New System.Drawing.Size(192, 16)
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button1.Location = New System.Drawing.Point(192, 252)
        Me.Button1.Size = New System.Drawing.Size(16, 16)
        Me.Button1.Text = "«"
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button2.Location = New System.Drawing.Point(208, 252)
        Me.Button2.Size = New System.Drawing.Size(16, 16)
        Me.Button2.Text = "K"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button3.Location = New System.Drawing.Point(224, 252)
        Me.Button3.Size = New System.Drawing.Size(16, 16)
        Me.Button3.Text = "»"
        '
        'ImageList2
        '
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.ImageList2.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton1)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton2)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton3)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton4)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 0
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 1
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.ImageIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.DarkGreen
        Me.Panel1.Controls.Add(Me.Button6)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.ComboBox1)
        Me.Panel1.Location = New System.Drawing.Point(312, 108)
        Me.Panel1.Size = New System.Drawing.Size(148, 84)
        Me.Panel1.Visible = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(104, 56)
        Me.Button6.Size = New System.Drawing.Size(32, 20)
        Me.Button6.Text = "go"
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button5.Location = New System.Drawing.Point(128, 4)
        Me.Button5.Size = New System.Drawing.Size(16, 16)
        Me.Button5.Text = "x"
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Button4.Location = New System.Drawing.Point(12, 56)
        Me.Button4.Size = New System.Drawing.Size(84, 20)
        Me.Button4.Text = "Aktualisieren"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Size = New System.Drawing.Size(88, 12)
        Me.Label2.Text = "Kategorie:"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(12, 24)
        Me.ComboBox1.Size = New System.Drawing.Size(124, 21)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.ProgressBar1)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.PictureBox3)
        Me.Panel2.Location = New System.Drawing.Point(16, 8)
        Me.Panel2.Size = New System.Drawing.Size(216, 100)
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)
        Me.Label4.Location = New System.Drawing.Point(120, 28)
        Me.Label4.Size = New System.Drawing.Size(92, 16)
        Me.Label4.Text = "Professional"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(12, 8)
        Me.Label3.Size = New System.Drawing.Size(160, 24)
        Me.Label3.Text = "Month Planner.Net"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(44, 84)
        Me.ProgressBar1.Size = New System.Drawing.Size(128, 8)
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(48, 44)
        Me.PictureBox2.Size = New System.Drawing.Size(36, 36)
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(92, 44)
        Me.PictureBox1.Size = New System.Drawing.Size(36, 36)
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(136, 44)
        Me.PictureBox3.Size = New System.Drawing.Size(36, 36)
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "WT"
        Me.ColumnHeader4.Width = 32
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Datum"
        Me.ColumnHeader1.Width = 35
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Zeit"
        Me.ColumnHeader3.Width = 63
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Betreff"
        Me.ColumnHeader2.Width = 200
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "OID"
        Me.ColumnHeader5.Width = 0
        '
        'ListView1
        '
        Me.ListView1.Columns.Add(Me.ColumnHeader4)
        Me.ListView1.Columns.Add(Me.ColumnHeader1)
        Me.ListView1.Columns.Add(Me.ColumnHeader3)
        Me.ListView1.Columns.Add(Me.ColumnHeader2)
        Me.ListView1.Columns.Add(Me.ColumnHeader5)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(260, 0)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Size = New System.Drawing.Size(240, 252)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.Visible = False
        '
        'C1FlexGrid1
        '
        Me.C1FlexGrid1.AllowEditing = False
        Me.C1FlexGrid1.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.C1FlexGrid1.AutoResize = False
        Me.C1FlexGrid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.C1FlexGrid1.Cols.Count = 5
        Me.C1FlexGrid1.Cols.Fixed = 2
        Me.C1FlexGrid1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular)
        Me.C1FlexGrid1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid1.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.C1FlexGrid1.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.C1FlexGrid1.Location = New System.Drawing.Point(536, 0)
        Me.C1FlexGrid1.Rows.Count = 1
        Me.C1FlexGrid1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.C1FlexGrid1.ShowCursor = True
        Me.C1FlexGrid1.Size = New System.Drawing.Size(228, 252)
        Me.C1FlexGrid1.Styles.Alternate.BackColor = System.Drawing.Color.LightGreen
        Me.C1FlexGrid1.Styles.Alternate.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Alternate.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Alternate.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Alternate.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.C1FlexGrid1.Styles.EmptyArea.Border.Color = System.Drawing.SystemColors.ControlDarkDark
        Me.C1FlexGrid1.Styles.EmptyArea.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.EmptyArea.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.EmptyArea.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.EmptyArea.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
        Me.C1FlexGrid1.Styles.Fixed.Border.Color = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGrid1.Styles.Fixed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.C1FlexGrid1.Styles.Fixed.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Fixed.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Fixed.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Focus.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Focus.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Focus.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Focus.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Frozen.BackColor = System.Drawing.Color.Beige
        Me.C1FlexGrid1.Styles.Frozen.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Frozen.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Frozen.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Frozen.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid1.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.Styles.Highlight.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Highlight.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Highlight.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Highlight.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Normal.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular)
        Me.C1FlexGrid1.Styles.Normal.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Normal.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Normal.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Normal.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Search.BackColor = System.Drawing.SystemColors.Highlight
        Me.C1FlexGrid1.Styles.Search.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.C1FlexGrid1.Styles.Search.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.LeftTop
        Me.C1FlexGrid1.Styles.Search.ImageSpacing = 0
        Me.C1FlexGrid1.Styles.Search.Margins = New System.Drawing.Printing.Margins(0, 0, 0, 0)
        Me.C1FlexGrid1.Styles.Search.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
        Me.C1FlexGrid1.SupportInfo = "6AGeDzQBBA4RABEPBgH7D2cBVA5UAHgPWwHYDlEB6Q8/AQ=="
        Me.C1FlexGrid1.Visible = False
        '
        'ImageList3
        '
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.ImageList3.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.ImageList3.ImageSize = New System.Drawing.Size(6, 6)
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(792, 92)
        Me.PictureBox4.Size = New System.Drawing.Size(36, 36)
        Me.PictureBox4.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 1000
        '
        'MenuItem26
        '
        Me.MenuItem26.Text = "Jahresübersicht..."
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(890, 282)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.C1FlexGrid1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Menu = Me.MainMenu1
        Me.Text = "Month Planner.Net"

    End Sub

End Class
