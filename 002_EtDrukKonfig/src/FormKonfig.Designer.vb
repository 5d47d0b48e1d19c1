<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKonfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RadioTransmisjaPełna As System.Windows.Forms.RadioButton
    Friend WithEvents RadioTransmisjaRoznicowa As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButWskazKatalogTransmisjiZKolektorem As System.Windows.Forms.Button
    Friend WithEvents TextKatalogTransmisjiZKolektorem As System.Windows.Forms.TextBox
    Friend WithEvents GroupOpcje As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumerCom8400Bt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumerCom8400VCom As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumerCom8300Dok As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioCom8300RS As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCom8300Dok As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCom8400Bt As System.Windows.Forms.RadioButton
    Friend WithEvents RadioCom8400VCom As System.Windows.Forms.RadioButton
    Friend WithEvents CheckKasujBezPytania As System.Windows.Forms.CheckBox
    Friend WithEvents ButAnuluj As System.Windows.Forms.Button
    Friend WithEvents ButZapisz As System.Windows.Forms.Button
    Friend WithEvents GroupCom As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButTestCom As System.Windows.Forms.Button
    Friend WithEvents SerialPortCom As System.IO.Ports.SerialPort
    Friend WithEvents NumerCom8300RS As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButWskazKatalogPlikow As System.Windows.Forms.Button
    Friend WithEvents TextKatalogDlaPlikow As System.Windows.Forms.TextBox
    Friend WithEvents GroupKatalog As System.Windows.Forms.GroupBox
    Friend WithEvents CheckKompTransmis As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormKonfig))
        Me.ButAnuluj = New System.Windows.Forms.Button
        Me.ButZapisz = New System.Windows.Forms.Button
        Me.GroupKatalog = New System.Windows.Forms.GroupBox
        Me.ButWskazKatalogPlikow = New System.Windows.Forms.Button
        Me.TextKatalogDlaPlikow = New System.Windows.Forms.TextBox
        Me.CheckKompTransmis = New System.Windows.Forms.CheckBox
        Me.CheckKasujBezPytania = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButWskazKatalogTransmisjiZKolektorem = New System.Windows.Forms.Button
        Me.TextKatalogTransmisjiZKolektorem = New System.Windows.Forms.TextBox
        Me.GroupCom = New System.Windows.Forms.GroupBox
        Me.RadioCom8300RS = New System.Windows.Forms.RadioButton
        Me.RadioCom8300Dok = New System.Windows.Forms.RadioButton
        Me.RadioCom8400Bt = New System.Windows.Forms.RadioButton
        Me.RadioCom8400VCom = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.NumerCom8400Bt = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.NumerCom8400VCom = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.NumerCom8300Dok = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumerCom8300RS = New System.Windows.Forms.NumericUpDown
        Me.GroupOpcje = New System.Windows.Forms.GroupBox
        Me.ButTestCom = New System.Windows.Forms.Button
        Me.SerialPortCom = New System.IO.Ports.SerialPort(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RadioTransmisjaRoznicowa = New System.Windows.Forms.RadioButton
        Me.RadioTransmisjaPełna = New System.Windows.Forms.RadioButton
        Me.GroupKatalog.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupCom.SuspendLayout()
        CType(Me.NumerCom8400Bt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumerCom8400VCom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumerCom8300Dok, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumerCom8300RS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupOpcje.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButAnuluj
        '
        Me.ButAnuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButAnuluj.Location = New System.Drawing.Point(419, 306)
        Me.ButAnuluj.Name = "ButAnuluj"
        Me.ButAnuluj.Size = New System.Drawing.Size(75, 23)
        Me.ButAnuluj.TabIndex = 3
        Me.ButAnuluj.Text = "Anuluj"
        '
        'ButZapisz
        '
        Me.ButZapisz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButZapisz.Location = New System.Drawing.Point(320, 306)
        Me.ButZapisz.Name = "ButZapisz"
        Me.ButZapisz.Size = New System.Drawing.Size(75, 23)
        Me.ButZapisz.TabIndex = 2
        Me.ButZapisz.Text = "Zapisz"
        '
        'GroupKatalog
        '
        Me.GroupKatalog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupKatalog.Controls.Add(Me.ButWskazKatalogPlikow)
        Me.GroupKatalog.Controls.Add(Me.TextKatalogDlaPlikow)
        Me.GroupKatalog.Location = New System.Drawing.Point(11, 11)
        Me.GroupKatalog.Name = "GroupKatalog"
        Me.GroupKatalog.Size = New System.Drawing.Size(483, 56)
        Me.GroupKatalog.TabIndex = 0
        Me.GroupKatalog.TabStop = False
        Me.GroupKatalog.Text = "Sieciowy katalog dla plików z inwentaryzatora"
        '
        'ButWskazKatalogPlikow
        '
        Me.ButWskazKatalogPlikow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButWskazKatalogPlikow.BackColor = System.Drawing.Color.White
        Me.ButWskazKatalogPlikow.Image = CType(resources.GetObject("ButWskazKatalogPlikow.Image"), System.Drawing.Image)
        Me.ButWskazKatalogPlikow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButWskazKatalogPlikow.Location = New System.Drawing.Point(386, 11)
        Me.ButWskazKatalogPlikow.Name = "ButWskazKatalogPlikow"
        Me.ButWskazKatalogPlikow.Size = New System.Drawing.Size(80, 40)
        Me.ButWskazKatalogPlikow.TabIndex = 1
        Me.ButWskazKatalogPlikow.Text = "Wskaż"
        Me.ButWskazKatalogPlikow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButWskazKatalogPlikow.UseVisualStyleBackColor = False
        '
        'TextKatalogDlaPlikow
        '
        Me.TextKatalogDlaPlikow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextKatalogDlaPlikow.Location = New System.Drawing.Point(24, 20)
        Me.TextKatalogDlaPlikow.Name = "TextKatalogDlaPlikow"
        Me.TextKatalogDlaPlikow.Size = New System.Drawing.Size(354, 20)
        Me.TextKatalogDlaPlikow.TabIndex = 0
        '
        'CheckKompTransmis
        '
        Me.CheckKompTransmis.Location = New System.Drawing.Point(25, 68)
        Me.CheckKompTransmis.Name = "CheckKompTransmis"
        Me.CheckKompTransmis.Size = New System.Drawing.Size(376, 40)
        Me.CheckKompTransmis.TabIndex = 1
        Me.CheckKompTransmis.Text = "Do tego komputera podłączony jest fizycznie kolektor i z tego komputera wykonywane są transmisje do/z kolektora"
        '
        'CheckKasujBezPytania
        '
        Me.CheckKasujBezPytania.AutoSize = True
        Me.CheckKasujBezPytania.Location = New System.Drawing.Point(11, 44)
        Me.CheckKasujBezPytania.Name = "CheckKasujBezPytania"
        Me.CheckKasujBezPytania.Size = New System.Drawing.Size(216, 17)
        Me.CheckKasujBezPytania.TabIndex = 2
        Me.CheckKasujBezPytania.Text = "Kasuj odczytane dokumenty bez pytania"
        Me.CheckKasujBezPytania.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ButWskazKatalogTransmisjiZKolektorem)
        Me.GroupBox1.Controls.Add(Me.TextKatalogTransmisjiZKolektorem)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 114)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(483, 56)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Katalog transmisji z kolektorem danych (Terminal)"
        '
        'ButWskazKatalogTransmisjiZKolektorem
        '
        Me.ButWskazKatalogTransmisjiZKolektorem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButWskazKatalogTransmisjiZKolektorem.BackColor = System.Drawing.Color.White
        Me.ButWskazKatalogTransmisjiZKolektorem.Image = CType(resources.GetObject("ButWskazKatalogTransmisjiZKolektorem.Image"), System.Drawing.Image)
        Me.ButWskazKatalogTransmisjiZKolektorem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButWskazKatalogTransmisjiZKolektorem.Location = New System.Drawing.Point(386, 11)
        Me.ButWskazKatalogTransmisjiZKolektorem.Name = "ButWskazKatalogTransmisjiZKolektorem"
        Me.ButWskazKatalogTransmisjiZKolektorem.Size = New System.Drawing.Size(80, 40)
        Me.ButWskazKatalogTransmisjiZKolektorem.TabIndex = 1
        Me.ButWskazKatalogTransmisjiZKolektorem.Text = "Wskaż"
        Me.ButWskazKatalogTransmisjiZKolektorem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButWskazKatalogTransmisjiZKolektorem.UseVisualStyleBackColor = False
        '
        'TextKatalogTransmisjiZKolektorem
        '
        Me.TextKatalogTransmisjiZKolektorem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextKatalogTransmisjiZKolektorem.Location = New System.Drawing.Point(24, 20)
        Me.TextKatalogTransmisjiZKolektorem.Name = "TextKatalogTransmisjiZKolektorem"
        Me.TextKatalogTransmisjiZKolektorem.Size = New System.Drawing.Size(354, 20)
        Me.TextKatalogTransmisjiZKolektorem.TabIndex = 0
        '
        'GroupCom
        '
        Me.GroupCom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupCom.Controls.Add(Me.RadioCom8300RS)
        Me.GroupCom.Controls.Add(Me.RadioCom8300Dok)
        Me.GroupCom.Controls.Add(Me.RadioCom8400Bt)
        Me.GroupCom.Controls.Add(Me.RadioCom8400VCom)
        Me.GroupCom.Controls.Add(Me.Label5)
        Me.GroupCom.Controls.Add(Me.NumerCom8400Bt)
        Me.GroupCom.Controls.Add(Me.Label4)
        Me.GroupCom.Controls.Add(Me.NumerCom8400VCom)
        Me.GroupCom.Controls.Add(Me.Label2)
        Me.GroupCom.Controls.Add(Me.NumerCom8300Dok)
        Me.GroupCom.Controls.Add(Me.Label1)
        Me.GroupCom.Controls.Add(Me.NumerCom8300RS)
        Me.GroupCom.Location = New System.Drawing.Point(11, 176)
        Me.GroupCom.Name = "GroupCom"
        Me.GroupCom.Size = New System.Drawing.Size(483, 78)
        Me.GroupCom.TabIndex = 4
        Me.GroupCom.TabStop = False
        Me.GroupCom.Text = "Numery portów COM oraz domyślne urządzenie:"
        '
        'RadioCom8300RS
        '
        Me.RadioCom8300RS.AutoSize = True
        Me.RadioCom8300RS.Location = New System.Drawing.Point(14, 42)
        Me.RadioCom8300RS.Name = "RadioCom8300RS"
        Me.RadioCom8300RS.Size = New System.Drawing.Size(14, 13)
        Me.RadioCom8300RS.TabIndex = 1
        Me.RadioCom8300RS.UseVisualStyleBackColor = True
        '
        'RadioCom8300Dok
        '
        Me.RadioCom8300Dok.AutoSize = True
        Me.RadioCom8300Dok.Location = New System.Drawing.Point(134, 41)
        Me.RadioCom8300Dok.Name = "RadioCom8300Dok"
        Me.RadioCom8300Dok.Size = New System.Drawing.Size(14, 13)
        Me.RadioCom8300Dok.TabIndex = 4
        Me.RadioCom8300Dok.UseVisualStyleBackColor = True
        '
        'RadioCom8400Bt
        '
        Me.RadioCom8400Bt.AutoSize = True
        Me.RadioCom8400Bt.Location = New System.Drawing.Point(253, 42)
        Me.RadioCom8400Bt.Name = "RadioCom8400Bt"
        Me.RadioCom8400Bt.Size = New System.Drawing.Size(14, 13)
        Me.RadioCom8400Bt.TabIndex = 7
        Me.RadioCom8400Bt.UseVisualStyleBackColor = True
        '
        'RadioCom8400VCom
        '
        Me.RadioCom8400VCom.AutoSize = True
        Me.RadioCom8400VCom.Checked = True
        Me.RadioCom8400VCom.Location = New System.Drawing.Point(373, 41)
        Me.RadioCom8400VCom.Name = "RadioCom8400VCom"
        Me.RadioCom8400VCom.Size = New System.Drawing.Size(14, 13)
        Me.RadioCom8400VCom.TabIndex = 10
        Me.RadioCom8400VCom.TabStop = True
        Me.RadioCom8400VCom.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(239, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "CPT-8400 Bluetooth"
        '
        'NumerCom8400Bt
        '
        Me.NumerCom8400Bt.Location = New System.Drawing.Point(271, 39)
        Me.NumerCom8400Bt.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumerCom8400Bt.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumerCom8400Bt.Name = "NumerCom8400Bt"
        Me.NumerCom8400Bt.Size = New System.Drawing.Size(59, 20)
        Me.NumerCom8400Bt.TabIndex = 8
        Me.NumerCom8400Bt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumerCom8400Bt.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(364, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "CPT-8400 VCOM"
        '
        'NumerCom8400VCom
        '
        Me.NumerCom8400VCom.Location = New System.Drawing.Point(391, 38)
        Me.NumerCom8400VCom.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumerCom8400VCom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumerCom8400VCom.Name = "NumerCom8400VCom"
        Me.NumerCom8400VCom.Size = New System.Drawing.Size(59, 20)
        Me.NumerCom8400VCom.TabIndex = 11
        Me.NumerCom8400VCom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumerCom8400VCom.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(123, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "CPT-8300 DOK-IR"
        '
        'NumerCom8300Dok
        '
        Me.NumerCom8300Dok.Location = New System.Drawing.Point(152, 38)
        Me.NumerCom8300Dok.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumerCom8300Dok.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumerCom8300Dok.Name = "NumerCom8300Dok"
        Me.NumerCom8300Dok.Size = New System.Drawing.Size(59, 20)
        Me.NumerCom8300Dok.TabIndex = 5
        Me.NumerCom8300Dok.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumerCom8300Dok.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "CPT-8300 RS-232"
        '
        'NumerCom8300RS
        '
        Me.NumerCom8300RS.Location = New System.Drawing.Point(32, 39)
        Me.NumerCom8300RS.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumerCom8300RS.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumerCom8300RS.Name = "NumerCom8300RS"
        Me.NumerCom8300RS.Size = New System.Drawing.Size(59, 20)
        Me.NumerCom8300RS.TabIndex = 2
        Me.NumerCom8300RS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumerCom8300RS.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GroupOpcje
        '
        Me.GroupOpcje.Controls.Add(Me.RadioTransmisjaPełna)
        Me.GroupOpcje.Controls.Add(Me.RadioTransmisjaRoznicowa)
        Me.GroupOpcje.Controls.Add(Me.CheckKasujBezPytania)
        Me.GroupOpcje.Location = New System.Drawing.Point(11, 260)
        Me.GroupOpcje.Name = "GroupOpcje"
        Me.GroupOpcje.Size = New System.Drawing.Size(289, 70)
        Me.GroupOpcje.TabIndex = 5
        Me.GroupOpcje.TabStop = False
        Me.GroupOpcje.Text = "Ustawienia transmisji"
        '
        'ButTestCom
        '
        Me.ButTestCom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButTestCom.Location = New System.Drawing.Point(320, 268)
        Me.ButTestCom.Name = "ButTestCom"
        Me.ButTestCom.Size = New System.Drawing.Size(174, 23)
        Me.ButTestCom.TabIndex = 1
        Me.ButTestCom.Text = "Test połączenia z kolektorem"
        '
        'SerialPortCom
        '
        Me.SerialPortCom.BaudRate = 115200
        Me.SerialPortCom.RtsEnable = True
        '
        'RadioTransmisjaRoznicowa
        '
        Me.RadioTransmisjaRoznicowa.AutoSize = True
        Me.RadioTransmisjaRoznicowa.Location = New System.Drawing.Point(11, 21)
        Me.RadioTransmisjaRoznicowa.Name = "RadioTransmisjaRoznicowa"
        Me.RadioTransmisjaRoznicowa.Size = New System.Drawing.Size(126, 17)
        Me.RadioTransmisjaRoznicowa.TabIndex = 3
        Me.RadioTransmisjaRoznicowa.TabStop = True
        Me.RadioTransmisjaRoznicowa.Text = "Transmisja różnicowa"
        Me.RadioTransmisjaRoznicowa.UseVisualStyleBackColor = True
        '
        'RadioTransmisjaPełna
        '
        Me.RadioTransmisjaPełna.AutoSize = True
        Me.RadioTransmisjaPełna.Location = New System.Drawing.Point(147, 21)
        Me.RadioTransmisjaPełna.Name = "RadioTransmisjaPełna"
        Me.RadioTransmisjaPełna.Size = New System.Drawing.Size(127, 17)
        Me.RadioTransmisjaPełna.TabIndex = 4
        Me.RadioTransmisjaPełna.TabStop = True
        Me.RadioTransmisjaPełna.Text = "Wysyłanie całej bazy"
        Me.RadioTransmisjaPełna.UseVisualStyleBackColor = True
        '
        'FormKonfig
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(505, 342)
        Me.Controls.Add(Me.ButTestCom)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButZapisz)
        Me.Controls.Add(Me.GroupKatalog)
        Me.Controls.Add(Me.GroupCom)
        Me.Controls.Add(Me.ButAnuluj)
        Me.Controls.Add(Me.GroupOpcje)
        Me.Controls.Add(Me.CheckKompTransmis)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormKonfig"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Text = "Konfiguracja"
        Me.GroupKatalog.ResumeLayout(False)
        Me.GroupKatalog.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupCom.ResumeLayout(False)
        Me.GroupCom.PerformLayout()
        CType(Me.NumerCom8400Bt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumerCom8400VCom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumerCom8300Dok, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumerCom8300RS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupOpcje.ResumeLayout(False)
        Me.GroupOpcje.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
