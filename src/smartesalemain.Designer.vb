Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(smartesalemain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem25 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem29 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem55 = New System.Windows.Forms.MenuItem()
        Me.MenuItem56 = New System.Windows.Forms.MenuItem()
        Me.MenuItem57 = New System.Windows.Forms.MenuItem()
        Me.MenuItem58 = New System.Windows.Forms.MenuItem()
        Me.MenuItem59 = New System.Windows.Forms.MenuItem()
        Me.MenuItem60 = New System.Windows.Forms.MenuItem()
        Me.MenuItem61 = New System.Windows.Forms.MenuItem()
        Me.MenuItem62 = New System.Windows.Forms.MenuItem()
        Me.MenuItem63 = New System.Windows.Forms.MenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MainMenu2 = New System.Windows.Forms.MainMenu()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem28 = New System.Windows.Forms.MenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.MainMenu3 = New System.Windows.Forms.MainMenu()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.MainMenu4 = New System.Windows.Forms.MainMenu()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.VScrollBar3 = New System.Windows.Forms.VScrollBar()
        Me.VScrollBar2 = New System.Windows.Forms.VScrollBar()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.TextBox41 = New System.Windows.Forms.TextBox()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem226 = New System.Windows.Forms.MenuItem()
        Me.MenuItem227 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton()
        Me.MainMenu5 = New System.Windows.Forms.MainMenu()
        Me.MainMenu6 = New System.Windows.Forms.MainMenu()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.MenuItem44 = New System.Windows.Forms.MenuItem()
        Me.MenuItem27 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.MainMenu9 = New System.Windows.Forms.MainMenu()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.MenuItem34 = New System.Windows.Forms.MenuItem()
        Me.MenuItem26 = New System.Windows.Forms.MenuItem()
        Me.MenuItem37 = New System.Windows.Forms.MenuItem()
        Me.MenuItem35 = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.MenuItem36 = New System.Windows.Forms.MenuItem()
        Me.MainMenu8 = New System.Windows.Forms.MainMenu()
        Me.MenuItem31 = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainMenu11 = New System.Windows.Forms.MainMenu()
        Me.MenuItem461 = New System.Windows.Forms.MenuItem()
        Me.MenuItem49 = New System.Windows.Forms.MenuItem()
        Me.MenuItem30 = New System.Windows.Forms.MenuItem()
        Me.MenuItem51 = New System.Windows.Forms.MenuItem()
        Me.MenuItem32 = New System.Windows.Forms.MenuItem()
        Me.MenuItem46 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.Text = "done"
        Me.MenuItem2.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem24)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem25)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem29)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem2.Text = "Menu"
        Me.MenuItem7.Text = "英漢詞典"
        Me.MenuItem24.Text = "-"
        Me.MenuItem8.Text = "工程計算用機"
        Me.MenuItem3.Text = "-"
        Me.MenuItem25.Text = "註冊"
        Me.MenuItem13.Text = "-"
        Me.MenuItem15.Text = "about"
        Me.MenuItem29.Text = "-"
        Me.MenuItem9.MenuItems.Add(Me.MenuItem55)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem56)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem57)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem58)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem59)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem60)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem61)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem62)
        Me.MenuItem9.MenuItems.Add(Me.MenuItem63)
        Me.MenuItem9.Text = "語言"
        Me.MenuItem55.Text = "English"
        Me.MenuItem56.Text = "French"
        Me.MenuItem57.Text = "German"
        Me.MenuItem58.Text = "Italian"
        Me.MenuItem59.Text = "Spanish"
        Me.MenuItem60.Text = "Portuguese"
        Me.MenuItem61.Text = "Japanese"
        Me.MenuItem62.Text = "Chinese(Traditional)"
        Me.MenuItem63.Text = "Chinese(Simplified)"
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.TextBox3)
        Me.Panel1.Controls.Add(Me.TextBox15)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Location = New System.Drawing.Point(0, 136)
        Me.Panel1.Size = New System.Drawing.Size(240, 264)
        Me.Panel1.Visible = False
        Me.Label18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(0, 112)
        Me.Label18.Size = New System.Drawing.Size(296, 24)
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(0, 152)
        Me.Label9.Size = New System.Drawing.Size(240, 64)
        Me.TextBox3.Enabled = False
        Me.TextBox3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox3.Location = New System.Drawing.Point(0, 24)
        Me.TextBox3.Size = New System.Drawing.Size(232, 26)
        Me.TextBox3.Text = ""
        Me.TextBox15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox15.Location = New System.Drawing.Point(0, 80)
        Me.TextBox15.Size = New System.Drawing.Size(232, 26)
        Me.TextBox15.Text = ""
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(0, 56)
        Me.Label5.Size = New System.Drawing.Size(232, 22)
        Me.Label5.Text = "Registeration key"
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Size = New System.Drawing.Size(232, 24)
        Me.Label6.Text = "Pocket Pc ID"
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(64, Byte), CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(0, 224)
        Me.Label7.Size = New System.Drawing.Size(296, 24)
        Me.Label7.Text = "support@example.com"
        Me.MainMenu2.MenuItems.Add(Me.MenuItem10)
        Me.MainMenu2.MenuItems.Add(Me.MenuItem28)
        Me.MenuItem10.Text = "關閉"
        Me.MenuItem28.Text = "送出"
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Location = New System.Drawing.Point(216, 120)
        Me.Panel2.Size = New System.Drawing.Size(246, 276)
        Me.Panel2.Visible = False
        Me.Label15.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular)
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(8, 122)
        Me.Label15.Size = New System.Drawing.Size(232, 54)
        Me.Label15.Text = "DalderixDictionary Standard  v.1.0.200511"
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(16, 216)
        Me.Label16.Size = New System.Drawing.Size(216, 56)
        Me.Label16.Text = "Copyright (c) 2005 Dalderix Software All right reserved."
        Me.Label17.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular)
        Me.Label17.Location = New System.Drawing.Point(8, 24)
        Me.Label17.Size = New System.Drawing.Size(232, 22)
        Me.Label17.Text = "Dalderix Software Co."
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(8, 64)
        Me.Label14.Size = New System.Drawing.Size(240, 22)
        Me.Label14.Text = "support@example.com"
        Me.MainMenu3.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem5.Text = "關閉"
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(0, 240)
        Me.Label20.Size = New System.Drawing.Size(232, 24)
        Me.Label20.Text = "Account data"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Panel3.Controls.Add(Me.TextBox4)
        Me.Panel3.Location = New System.Drawing.Point(480, 24)
        Me.Panel3.Size = New System.Drawing.Size(240, 280)
        Me.Panel3.Visible = False
        Me.TextBox4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox4.Multiline = True
        Me.TextBox4.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox4.Size = New System.Drawing.Size(238, 272)
        Me.TextBox4.Text = ""
        Me.Panel4.Controls.Add(Me.TextBox1)
        Me.Panel4.Location = New System.Drawing.Point(280, 72)
        Me.Panel4.Size = New System.Drawing.Size(238, 280)
        Me.Panel4.Visible = False
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox1.Multiline = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(238, 272)
        Me.TextBox1.Text = ""
        Me.MainMenu4.MenuItems.Add(Me.MenuItem18)
        Me.MenuItem18.Text = "關閉"
        Me.PictureBox1.Size = New System.Drawing.Size(240, 276)
        Me.Panel13.Controls.Add(Me.ListBox1)
        Me.Panel13.Controls.Add(Me.Panel14)
        Me.Panel13.Controls.Add(Me.TextBox41)
        Me.Panel13.Controls.Add(Me.Button7)
        Me.Panel13.Controls.Add(Me.PictureBox3)
        Me.Panel13.Location = New System.Drawing.Point(249, 55)
        Me.Panel13.Size = New System.Drawing.Size(240, 272)
        Me.Panel13.Visible = False
        Me.ListBox1.Font = New System.Drawing.Font("PMingLiU", 12.0!, System.Drawing.FontStyle.Regular)
        Me.ListBox1.Location = New System.Drawing.Point(0, 24)
        Me.ListBox1.Size = New System.Drawing.Size(240, 242)
        Me.ListBox1.Visible = False
        Me.Panel14.Controls.Add(Me.VScrollBar3)
        Me.Panel14.Controls.Add(Me.VScrollBar2)
        Me.Panel14.Controls.Add(Me.PictureBox2)
        Me.Panel14.Location = New System.Drawing.Point(0, 64)
        Me.Panel14.Size = New System.Drawing.Size(240, 208)
        Me.Panel14.Visible = False
        Me.VScrollBar3.LargeChange = 160
        Me.VScrollBar3.Location = New System.Drawing.Point(224, 0)
        Me.VScrollBar3.Maximum = 800
        Me.VScrollBar3.Size = New System.Drawing.Size(16, 208)
        Me.VScrollBar3.SmallChange = 16
        Me.VScrollBar3.Visible = False
        Me.VScrollBar2.LargeChange = 1
        Me.VScrollBar2.Location = New System.Drawing.Point(224, 0)
        Me.VScrollBar2.Maximum = 91
        Me.VScrollBar2.Size = New System.Drawing.Size(16, 208)
        Me.PictureBox2.Size = New System.Drawing.Size(672, 1500)
        Me.TextBox41.ContextMenu = Me.ContextMenu1
        Me.TextBox41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox41.Size = New System.Drawing.Size(226, 26)
        Me.TextBox41.Text = ""
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem226)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem227)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem12)
        Me.MenuItem226.Text = "複製"
        Me.MenuItem227.Text = "貼上"
        Me.MenuItem12.Text = "清除"
        Me.Button7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Button7.Location = New System.Drawing.Point(224, 0)
        Me.Button7.Size = New System.Drawing.Size(16, 26)
        Me.PictureBox3.Location = New System.Drawing.Point(0, 28)
        Me.PictureBox3.Size = New System.Drawing.Size(240, 32)
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton1)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton2)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton3)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton4)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton5)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton6)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton7)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton9)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton8)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBarButton1.ImageIndex = 0
        Me.ToolBarButton2.ImageIndex = 1
        Me.ToolBarButton3.ImageIndex = 2
        Me.ToolBarButton4.ImageIndex = 3
        Me.ToolBarButton5.ImageIndex = 4
        Me.ToolBarButton6.ImageIndex = 5
        Me.ToolBarButton7.ImageIndex = 6
        Me.ToolBarButton9.ImageIndex = 7
        Me.ToolBarButton8.ImageIndex = 8
        Me.MainMenu6.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem21)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem23)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem44)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem27)
        Me.MenuItem6.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem6.Text = "選項"
        Me.MenuItem11.Text = "自建詞庫資料"
        Me.MenuItem21.Text = "-"
        Me.MenuItem14.Text = "游標詞句加入詞庫檔"
        Me.MenuItem23.Text = "-"
        Me.MenuItem44.Text = "全文檢索合併查詢結果(Max:1024)"
        Me.MenuItem27.Text = "-"
        Me.MenuItem4.Text = "關閉"
        Me.Panel6.Controls.Add(Me.Label8)
        Me.Panel6.Controls.Add(Me.TextBox2)
        Me.Panel6.Controls.Add(Me.ListView3)
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Controls.Add(Me.Label10)
        Me.Panel6.Location = New System.Drawing.Point(360, 160)
        Me.Panel6.Size = New System.Drawing.Size(240, 264)
        Me.Panel6.Visible = False
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(0, 24)
        Me.Label8.Size = New System.Drawing.Size(240, 16)
        Me.Label8.Text = "建立新資料,請輸入新的檔名"
        Me.TextBox2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox2.Location = New System.Drawing.Point(32, 0)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Size = New System.Drawing.Size(208, 22)
        Me.TextBox2.Text = ""
        Me.ListView3.Location = New System.Drawing.Point(0, 56)
        Me.ListView3.Size = New System.Drawing.Size(240, 208)
        Me.ListView3.View = System.Windows.Forms.View.Details
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(0, 4)
        Me.Label2.Size = New System.Drawing.Size(152, 22)
        Me.Label2.Text = "檔案"
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(0, 40)
        Me.Label10.Size = New System.Drawing.Size(240, 22)
        Me.MainMenu9.MenuItems.Add(Me.MenuItem16)
        Me.MainMenu9.MenuItems.Add(Me.MenuItem19)
        Me.MenuItem16.Text = "關閉"
        Me.MenuItem19.MenuItems.Add(Me.MenuItem20)
        Me.MenuItem19.MenuItems.Add(Me.MenuItem34)
        Me.MenuItem19.MenuItems.Add(Me.MenuItem26)
        Me.MenuItem19.MenuItems.Add(Me.MenuItem37)
        Me.MenuItem19.MenuItems.Add(Me.MenuItem35)
        Me.MenuItem19.MenuItems.Add(Me.MenuItem22)
        Me.MenuItem19.MenuItems.Add(Me.MenuItem36)
        Me.MenuItem19.Text = "選項"
        Me.MenuItem20.Text = "開啟詞庫資料"
        Me.MenuItem34.Text = "-"
        Me.MenuItem26.Text = "進入可自建詞庫模式"
        Me.MenuItem37.Text = "-"
        Me.MenuItem35.Text = "回英漢翻譯查詢"
        Me.MenuItem22.Text = "-"
        Me.MenuItem36.Text = "刪除檔案"
        Me.MainMenu8.MenuItems.Add(Me.MenuItem31)
        Me.MenuItem31.Text = "關閉"
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 168)
        Me.Label1.Size = New System.Drawing.Size(232, 54)
        Me.Label1.Text = "DalderixDictionary Standard  v.1.0.200511"
        Me.MainMenu11.MenuItems.Add(Me.MenuItem461)
        Me.MenuItem461.MenuItems.Add(Me.MenuItem49)
        Me.MenuItem461.MenuItems.Add(Me.MenuItem30)
        Me.MenuItem461.MenuItems.Add(Me.MenuItem51)
        Me.MenuItem461.MenuItems.Add(Me.MenuItem32)
        Me.MenuItem461.MenuItems.Add(Me.MenuItem46)
        Me.MenuItem461.Text = "選項"
        Me.MenuItem49.Text = "游標詞句寫入詞庫檔"
        Me.MenuItem30.Text = "-"
        Me.MenuItem51.Text = "全部詞句寫入詞庫檔"
        Me.MenuItem32.Text = "-"
        Me.MenuItem46.Text = "關閉"
        Me.MenuItem17.Text = "Fr-En"
        Me.ClientSize = New System.Drawing.Size(738, 424)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Menu = Me.MainMenu1
        Me.Text = "Dalderix"

    End Sub

#End Region

End Class
