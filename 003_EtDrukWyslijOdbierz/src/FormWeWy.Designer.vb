<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWeWy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStripTabelaPromocje As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KolumnyPromocjeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripTabelaTowary As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KolumnyTowaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RadioCom8300RS As System.Windows.Forms.RadioButton
    Friend WithEvents LblWersjaProgramu As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RadioCom8300Dok As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCom8400Bt As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCom8400VCom As System.Windows.Forms.RadioButton
    Friend WithEvents LblRodzajTransm As System.Windows.Forms.Label
    Friend WithEvents LblNumerSeryjny As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LblIleTowarow As System.Windows.Forms.Label
    Friend WithEvents LblDataBazyDanychKolekt As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LblWolnaPamiec As System.Windows.Forms.Label
    Friend WithEvents LblIleTransakcji As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LblDataSystKolektora As System.Windows.Forms.Label
    Friend WithEvents PanelWew As System.Windows.Forms.Panel
    Friend WithEvents ButSynchronizuj As System.Windows.Forms.Button
    Friend WithEvents ButStatus As System.Windows.Forms.Button
    Friend WithEvents ButWysun As System.Windows.Forms.Button
    Friend WithEvents ButWyslijZmiany As System.Windows.Forms.Button
    Friend WithEvents ButKasujBaze As System.Windows.Forms.Button
    Friend WithEvents ButKasujDokumenty As System.Windows.Forms.Button
    Friend WithEvents PanelWysuwany As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ButWyslijWszystko As System.Windows.Forms.Button
    Friend WithEvents ButOdbierz As System.Windows.Forms.Button
    Friend WithEvents SerialPortCom As System.IO.Ports.SerialPort

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWeWy))
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PanelWysuwany = New System.Windows.Forms.Panel()
        Me.PanelWew = New System.Windows.Forms.Panel()
        Me.ButWysun = New System.Windows.Forms.Button()
        Me.ButKasujBaze = New System.Windows.Forms.Button()
        Me.ButWyslijZmiany = New System.Windows.Forms.Button()
        Me.ButKasujDokumenty = New System.Windows.Forms.Button()
        Me.ButWyslijWszystko = New System.Windows.Forms.Button()
        Me.ButOdbierz = New System.Windows.Forms.Button()
        Me.ButSynchronizuj = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioCom8300RS = New System.Windows.Forms.RadioButton()
        Me.RadioCom8400VCom = New System.Windows.Forms.RadioButton()
        Me.RadioCom8300Dok = New System.Windows.Forms.RadioButton()
        Me.RadioCom8400Bt = New System.Windows.Forms.RadioButton()
        Me.ButStatus = New System.Windows.Forms.Button()
        Me.LblRodzajTransm = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LblWersjaProgramu = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LblWolnaPamiec = New System.Windows.Forms.Label()
        Me.LblIleTransakcji = New System.Windows.Forms.Label()
        Me.LblIleTowarow = New System.Windows.Forms.Label()
        Me.LblDataSystKolektora = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LblDataBazyDanychKolekt = New System.Windows.Forms.Label()
        Me.LblNumerSeryjny = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SerialPortCom = New System.IO.Ports.SerialPort(Me.components)
        Me.ContextMenuStripTabelaPromocje = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.KolumnyPromocjeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripTabelaTowary = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.KolumnyTowaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelWysuwany.SuspendLayout()
        Me.PanelWew.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripTabelaPromocje.SuspendLayout()
        Me.ContextMenuStripTabelaTowary.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(82, 118)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(320, 16)
        Me.ProgressBar1.TabIndex = 0
        '
        'PanelWysuwany
        '
        Me.PanelWysuwany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelWysuwany.BackColor = System.Drawing.Color.Silver
        Me.PanelWysuwany.Controls.Add(Me.PanelWew)
        Me.PanelWysuwany.Location = New System.Drawing.Point(406, 5)
        Me.PanelWysuwany.Name = "PanelWysuwany"
        Me.PanelWysuwany.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelWysuwany.Size = New System.Drawing.Size(297, 186)
        Me.PanelWysuwany.TabIndex = 14
        '
        'PanelWew
        '
        Me.PanelWew.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelWew.BackColor = System.Drawing.Color.White
        Me.PanelWew.Controls.Add(Me.ButWysun)
        Me.PanelWew.Controls.Add(Me.ButKasujBaze)
        Me.PanelWew.Controls.Add(Me.ButWyslijZmiany)
        Me.PanelWew.Controls.Add(Me.ButKasujDokumenty)
        Me.PanelWew.Controls.Add(Me.ButWyslijWszystko)
        Me.PanelWew.Controls.Add(Me.ButOdbierz)
        Me.PanelWew.Location = New System.Drawing.Point(3, 3)
        Me.PanelWew.Name = "PanelWew"
        Me.PanelWew.Size = New System.Drawing.Size(291, 180)
        Me.PanelWew.TabIndex = 13
        '
        'ButWysun
        '
        Me.ButWysun.Location = New System.Drawing.Point(5, 70)
        Me.ButWysun.Name = "ButWysun"
        Me.ButWysun.Size = New System.Drawing.Size(15, 29)
        Me.ButWysun.TabIndex = 14
        Me.ButWysun.Text = "<"
        Me.ButWysun.UseVisualStyleBackColor = True
        '
        'ButKasujBaze
        '
        Me.ButKasujBaze.BackColor = System.Drawing.Color.Silver
        Me.ButKasujBaze.Image = CType(resources.GetObject("ButKasujBaze.Image"), System.Drawing.Image)
        Me.ButKasujBaze.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButKasujBaze.Location = New System.Drawing.Point(113, 92)
        Me.ButKasujBaze.Name = "ButKasujBaze"
        Me.ButKasujBaze.Size = New System.Drawing.Size(80, 80)
        Me.ButKasujBaze.TabIndex = 3
        Me.ButKasujBaze.Text = "Kasuj bazę"
        Me.ButKasujBaze.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButKasujBaze.UseVisualStyleBackColor = False
        '
        'ButWyslijZmiany
        '
        Me.ButWyslijZmiany.BackColor = System.Drawing.Color.Silver
        Me.ButWyslijZmiany.Image = CType(resources.GetObject("ButWyslijZmiany.Image"), System.Drawing.Image)
        Me.ButWyslijZmiany.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButWyslijZmiany.Location = New System.Drawing.Point(113, 7)
        Me.ButWyslijZmiany.Name = "ButWyslijZmiany"
        Me.ButWyslijZmiany.Size = New System.Drawing.Size(80, 80)
        Me.ButWyslijZmiany.TabIndex = 0
        Me.ButWyslijZmiany.Text = "Wyślij zmiany"
        Me.ButWyslijZmiany.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButWyslijZmiany.UseVisualStyleBackColor = False
        '
        'ButKasujDokumenty
        '
        Me.ButKasujDokumenty.BackColor = System.Drawing.Color.Silver
        Me.ButKasujDokumenty.Image = CType(resources.GetObject("ButKasujDokumenty.Image"), System.Drawing.Image)
        Me.ButKasujDokumenty.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButKasujDokumenty.Location = New System.Drawing.Point(26, 92)
        Me.ButKasujDokumenty.Name = "ButKasujDokumenty"
        Me.ButKasujDokumenty.Size = New System.Drawing.Size(80, 80)
        Me.ButKasujDokumenty.TabIndex = 2
        Me.ButKasujDokumenty.Text = "Kasuj dokumenty"
        Me.ButKasujDokumenty.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButKasujDokumenty.UseVisualStyleBackColor = False
        '
        'ButWyslijWszystko
        '
        Me.ButWyslijWszystko.BackColor = System.Drawing.Color.Silver
        Me.ButWyslijWszystko.Image = CType(resources.GetObject("ButWyslijWszystko.Image"), System.Drawing.Image)
        Me.ButWyslijWszystko.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButWyslijWszystko.Location = New System.Drawing.Point(199, 7)
        Me.ButWyslijWszystko.Name = "ButWyslijWszystko"
        Me.ButWyslijWszystko.Size = New System.Drawing.Size(80, 80)
        Me.ButWyslijWszystko.TabIndex = 1
        Me.ButWyslijWszystko.Text = "Wyślij wszystko"
        Me.ButWyslijWszystko.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButWyslijWszystko.UseVisualStyleBackColor = False
        '
        'ButOdbierz
        '
        Me.ButOdbierz.BackColor = System.Drawing.Color.Silver
        Me.ButOdbierz.Image = CType(resources.GetObject("ButOdbierz.Image"), System.Drawing.Image)
        Me.ButOdbierz.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButOdbierz.Location = New System.Drawing.Point(26, 7)
        Me.ButOdbierz.Name = "ButOdbierz"
        Me.ButOdbierz.Size = New System.Drawing.Size(80, 80)
        Me.ButOdbierz.TabIndex = 1
        Me.ButOdbierz.Text = "Odbierz"
        Me.ButOdbierz.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButOdbierz.UseVisualStyleBackColor = False
        '
        'ButSynchronizuj
        '
        Me.ButSynchronizuj.BackColor = System.Drawing.Color.Silver
        Me.ButSynchronizuj.Image = CType(resources.GetObject("ButSynchronizuj.Image"), System.Drawing.Image)
        Me.ButSynchronizuj.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButSynchronizuj.Location = New System.Drawing.Point(291, 14)
        Me.ButSynchronizuj.Name = "ButSynchronizuj"
        Me.ButSynchronizuj.Size = New System.Drawing.Size(80, 80)
        Me.ButSynchronizuj.TabIndex = 2
        Me.ButSynchronizuj.Text = "Synchronizuj"
        Me.ButSynchronizuj.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButSynchronizuj.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.RadioCom8300RS)
        Me.Panel1.Controls.Add(Me.RadioCom8400VCom)
        Me.Panel1.Controls.Add(Me.RadioCom8300Dok)
        Me.Panel1.Controls.Add(Me.RadioCom8400Bt)
        Me.Panel1.Location = New System.Drawing.Point(25, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(129, 85)
        Me.Panel1.TabIndex = 0
        '
        'RadioCom8300RS
        '
        Me.RadioCom8300RS.AutoSize = True
        Me.RadioCom8300RS.Location = New System.Drawing.Point(5, 5)
        Me.RadioCom8300RS.Name = "RadioCom8300RS"
        Me.RadioCom8300RS.Size = New System.Drawing.Size(112, 17)
        Me.RadioCom8300RS.TabIndex = 0
        Me.RadioCom8300RS.Text = "CPT-8300 RS-232"
        Me.RadioCom8300RS.UseVisualStyleBackColor = True
        '
        'RadioCom8400VCom
        '
        Me.RadioCom8400VCom.AutoSize = True
        Me.RadioCom8400VCom.Checked = True
        Me.RadioCom8400VCom.Location = New System.Drawing.Point(5, 65)
        Me.RadioCom8400VCom.Name = "RadioCom8400VCom"
        Me.RadioCom8400VCom.Size = New System.Drawing.Size(107, 17)
        Me.RadioCom8400VCom.TabIndex = 3
        Me.RadioCom8400VCom.TabStop = True
        Me.RadioCom8400VCom.Text = "CPT-8400 VCOM"
        Me.RadioCom8400VCom.UseVisualStyleBackColor = True
        '
        'RadioCom8300Dok
        '
        Me.RadioCom8300Dok.AutoSize = True
        Me.RadioCom8300Dok.Location = New System.Drawing.Point(5, 25)
        Me.RadioCom8300Dok.Name = "RadioCom8300Dok"
        Me.RadioCom8300Dok.Size = New System.Drawing.Size(113, 17)
        Me.RadioCom8300Dok.TabIndex = 1
        Me.RadioCom8300Dok.Text = "CPT-8300 DOK-IR"
        Me.RadioCom8300Dok.UseVisualStyleBackColor = True
        '
        'RadioCom8400Bt
        '
        Me.RadioCom8400Bt.AutoSize = True
        Me.RadioCom8400Bt.Location = New System.Drawing.Point(5, 45)
        Me.RadioCom8400Bt.Name = "RadioCom8400Bt"
        Me.RadioCom8400Bt.Size = New System.Drawing.Size(121, 17)
        Me.RadioCom8400Bt.TabIndex = 2
        Me.RadioCom8400Bt.Text = "CPT-8400 Bluetooth"
        Me.RadioCom8400Bt.UseVisualStyleBackColor = True
        '
        'ButStatus
        '
        Me.ButStatus.BackColor = System.Drawing.Color.Silver
        Me.ButStatus.Image = CType(resources.GetObject("ButStatus.Image"), System.Drawing.Image)
        Me.ButStatus.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButStatus.Location = New System.Drawing.Point(195, 14)
        Me.ButStatus.Name = "ButStatus"
        Me.ButStatus.Size = New System.Drawing.Size(80, 80)
        Me.ButStatus.TabIndex = 0
        Me.ButStatus.Text = "Status"
        Me.ButStatus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButStatus.UseVisualStyleBackColor = False
        '
        'LblRodzajTransm
        '
        Me.LblRodzajTransm.AutoSize = True
        Me.LblRodzajTransm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblRodzajTransm.Location = New System.Drawing.Point(84, 101)
        Me.LblRodzajTransm.Name = "LblRodzajTransm"
        Me.LblRodzajTransm.Size = New System.Drawing.Size(96, 13)
        Me.LblRodzajTransm.TabIndex = 9
        Me.LblRodzajTransm.Text = "Odbieranie danych"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LblWersjaProgramu)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.LblWolnaPamiec)
        Me.GroupBox1.Controls.Add(Me.LblIleTransakcji)
        Me.GroupBox1.Controls.Add(Me.LblIleTowarow)
        Me.GroupBox1.Controls.Add(Me.LblDataSystKolektora)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.LblDataBazyDanychKolekt)
        Me.GroupBox1.Controls.Add(Me.LblNumerSeryjny)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 143)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(391, 88)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Podłączony kolektor"
        '
        'LblWersjaProgramu
        '
        Me.LblWersjaProgramu.AutoSize = True
        Me.LblWersjaProgramu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblWersjaProgramu.Location = New System.Drawing.Point(103, 35)
        Me.LblWersjaProgramu.Name = "LblWersjaProgramu"
        Me.LblWersjaProgramu.Size = New System.Drawing.Size(19, 13)
        Me.LblWersjaProgramu.TabIndex = 1
        Me.LblWersjaProgramu.Text = "---"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(239, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(78, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Wolna pamięć:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(239, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(89, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Liczba transakcji:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Wersja programu:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(239, 35)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Liczba towarów:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 65)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Data systemowa:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Data bazy danych:"
        '
        'LblWolnaPamiec
        '
        Me.LblWolnaPamiec.AutoSize = True
        Me.LblWolnaPamiec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblWolnaPamiec.Location = New System.Drawing.Point(329, 20)
        Me.LblWolnaPamiec.Name = "LblWolnaPamiec"
        Me.LblWolnaPamiec.Size = New System.Drawing.Size(19, 13)
        Me.LblWolnaPamiec.TabIndex = 1
        Me.LblWolnaPamiec.Text = "---"
        '
        'LblIleTransakcji
        '
        Me.LblIleTransakcji.AutoSize = True
        Me.LblIleTransakcji.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblIleTransakcji.Location = New System.Drawing.Point(329, 50)
        Me.LblIleTransakcji.Name = "LblIleTransakcji"
        Me.LblIleTransakcji.Size = New System.Drawing.Size(19, 13)
        Me.LblIleTransakcji.TabIndex = 1
        Me.LblIleTransakcji.Text = "---"
        '
        'LblIleTowarow
        '
        Me.LblIleTowarow.AutoSize = True
        Me.LblIleTowarow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblIleTowarow.Location = New System.Drawing.Point(329, 35)
        Me.LblIleTowarow.Name = "LblIleTowarow"
        Me.LblIleTowarow.Size = New System.Drawing.Size(19, 13)
        Me.LblIleTowarow.TabIndex = 1
        Me.LblIleTowarow.Text = "---"
        '
        'LblDataSystKolektora
        '
        Me.LblDataSystKolektora.AutoSize = True
        Me.LblDataSystKolektora.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblDataSystKolektora.Location = New System.Drawing.Point(103, 65)
        Me.LblDataSystKolektora.Name = "LblDataSystKolektora"
        Me.LblDataSystKolektora.Size = New System.Drawing.Size(19, 13)
        Me.LblDataSystKolektora.TabIndex = 1
        Me.LblDataSystKolektora.Text = "---"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Numer seryjny:"
        '
        'LblDataBazyDanychKolekt
        '
        Me.LblDataBazyDanychKolekt.AutoSize = True
        Me.LblDataBazyDanychKolekt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblDataBazyDanychKolekt.Location = New System.Drawing.Point(103, 50)
        Me.LblDataBazyDanychKolekt.Name = "LblDataBazyDanychKolekt"
        Me.LblDataBazyDanychKolekt.Size = New System.Drawing.Size(19, 13)
        Me.LblDataBazyDanychKolekt.TabIndex = 1
        Me.LblDataBazyDanychKolekt.Text = "---"
        '
        'LblNumerSeryjny
        '
        Me.LblNumerSeryjny.AutoSize = True
        Me.LblNumerSeryjny.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblNumerSeryjny.Location = New System.Drawing.Point(103, 20)
        Me.LblNumerSeryjny.Name = "LblNumerSeryjny"
        Me.LblNumerSeryjny.Size = New System.Drawing.Size(19, 13)
        Me.LblNumerSeryjny.TabIndex = 1
        Me.LblNumerSeryjny.Text = "---"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 105)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 32)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'SerialPortCom
        '
        Me.SerialPortCom.BaudRate = 115200
        Me.SerialPortCom.PortName = "COM5"
        Me.SerialPortCom.RtsEnable = True
        '
        'ContextMenuStripTabelaPromocje
        '
        Me.ContextMenuStripTabelaPromocje.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KolumnyPromocjeToolStripMenuItem})
        Me.ContextMenuStripTabelaPromocje.Name = "ContextMenuStripTabela"
        Me.ContextMenuStripTabelaPromocje.Size = New System.Drawing.Size(123, 26)
        '
        'KolumnyPromocjeToolStripMenuItem
        '
        Me.KolumnyPromocjeToolStripMenuItem.Name = "KolumnyPromocjeToolStripMenuItem"
        Me.KolumnyPromocjeToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.KolumnyPromocjeToolStripMenuItem.Text = "Kolumny"
        '
        'ContextMenuStripTabelaTowary
        '
        Me.ContextMenuStripTabelaTowary.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KolumnyTowaryToolStripMenuItem})
        Me.ContextMenuStripTabelaTowary.Name = "ContextMenuStripTabela"
        Me.ContextMenuStripTabelaTowary.Size = New System.Drawing.Size(123, 26)
        '
        'KolumnyTowaryToolStripMenuItem
        '
        Me.KolumnyTowaryToolStripMenuItem.Name = "KolumnyTowaryToolStripMenuItem"
        Me.KolumnyTowaryToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.KolumnyTowaryToolStripMenuItem.Text = "Kolumny"
        '
        'FormWeWy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(434, 243)
        Me.Controls.Add(Me.PanelWysuwany)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButSynchronizuj)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ButStatus)
        Me.Controls.Add(Me.LblRodzajTransm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormWeWy"
        Me.Padding = New System.Windows.Forms.Padding(12)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Komunikacja z kolektorem"
        Me.PanelWysuwany.ResumeLayout(False)
        Me.PanelWew.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripTabelaPromocje.ResumeLayout(False)
        Me.ContextMenuStripTabelaTowary.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
