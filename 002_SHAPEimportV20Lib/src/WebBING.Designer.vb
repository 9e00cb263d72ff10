<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBING
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebBING))
        Me.WebBrowserBING = New System.Windows.Forms.WebBrowser()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.LabelLINK = New System.Windows.Forms.Label()
        Me.LabelFOLDER = New System.Windows.Forms.Label()
        Me.LabelGETP_0 = New System.Windows.Forms.Label()
        Me.LabelGETP_1 = New System.Windows.Forms.Label()
        Me.LabelKepszorzo = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonNYIL_L = New System.Windows.Forms.Button()
        Me.ButtonNYIL_F = New System.Windows.Forms.Button()
        Me.ButtonNYIL_B = New System.Windows.Forms.Button()
        Me.ButtonNYIL_J = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button15 = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WebBrowserBING
        '
        Me.WebBrowserBING.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.WebBrowserBING.Location = New System.Drawing.Point(12, 34)
        Me.WebBrowserBING.Margin = New System.Windows.Forms.Padding(0)
        Me.WebBrowserBING.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserBING.Name = "WebBrowserBING"
        Me.WebBrowserBING.ScrollBarsEnabled = False
        Me.WebBrowserBING.Size = New System.Drawing.Size(660, 660)
        Me.WebBrowserBING.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(220, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "BING MAPS kép betöltése"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(488, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(31, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "S"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'LabelLINK
        '
        Me.LabelLINK.AutoSize = True
        Me.LabelLINK.Location = New System.Drawing.Point(407, 10)
        Me.LabelLINK.Name = "LabelLINK"
        Me.LabelLINK.Size = New System.Drawing.Size(69, 16)
        Me.LabelLINK.TabIndex = 3
        Me.LabelLINK.Text = "LabelLINK"
        Me.LabelLINK.Visible = False
        '
        'LabelFOLDER
        '
        Me.LabelFOLDER.AutoSize = True
        Me.LabelFOLDER.Location = New System.Drawing.Point(470, 9)
        Me.LabelFOLDER.Name = "LabelFOLDER"
        Me.LabelFOLDER.Size = New System.Drawing.Size(95, 16)
        Me.LabelFOLDER.TabIndex = 4
        Me.LabelFOLDER.Text = "LabelFOLDER"
        '
        'LabelGETP_0
        '
        Me.LabelGETP_0.AutoSize = True
        Me.LabelGETP_0.Location = New System.Drawing.Point(552, 10)
        Me.LabelGETP_0.Name = "LabelGETP_0"
        Me.LabelGETP_0.Size = New System.Drawing.Size(92, 16)
        Me.LabelGETP_0.TabIndex = 5
        Me.LabelGETP_0.Text = "LabelGETP_0"
        Me.LabelGETP_0.Visible = False
        '
        'LabelGETP_1
        '
        Me.LabelGETP_1.AutoSize = True
        Me.LabelGETP_1.Location = New System.Drawing.Point(632, 10)
        Me.LabelGETP_1.Name = "LabelGETP_1"
        Me.LabelGETP_1.Size = New System.Drawing.Size(92, 16)
        Me.LabelGETP_1.TabIndex = 6
        Me.LabelGETP_1.Text = "LabelGETP_1"
        Me.LabelGETP_1.Visible = False
        '
        'LabelKepszorzo
        '
        Me.LabelKepszorzo.AutoSize = True
        Me.LabelKepszorzo.Location = New System.Drawing.Point(906, 8)
        Me.LabelKepszorzo.Name = "LabelKepszorzo"
        Me.LabelKepszorzo.Size = New System.Drawing.Size(104, 16)
        Me.LabelKepszorzo.TabIndex = 7
        Me.LabelKepszorzo.Text = "LabelKepszorzo"
        Me.LabelKepszorzo.Visible = False
        '
        'Button3
        '
        Me.Button3.Enabled = False
        Me.Button3.Location = New System.Drawing.Point(1043, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(271, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Raszterkép mentése csatolása rajzba"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(385, 7)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(44, 22)
        Me.TextBox1.TabIndex = 10
        Me.TextBox1.Text = "18"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(435, 7)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(44, 22)
        Me.TextBox2.TabIndex = 11
        Me.TextBox2.Text = "46"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TextBox2.Visible = False
        '
        'Button4
        '
        Me.Button4.Enabled = False
        Me.Button4.Location = New System.Drawing.Point(601, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(180, 23)
        Me.Button4.TabIndex = 12
        Me.Button4.Text = "Raszterkép megjelenítése ->"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(299, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 18)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "BING kép"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(921, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 18)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "RASZTER kép"
        '
        'ButtonNYIL_L
        '
        Me.ButtonNYIL_L.BackgroundImage = My.Resources.Resources.NYIL_L
        Me.ButtonNYIL_L.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNYIL_L.Enabled = False
        Me.ButtonNYIL_L.Location = New System.Drawing.Point(687, 115)
        Me.ButtonNYIL_L.Name = "ButtonNYIL_L"
        Me.ButtonNYIL_L.Size = New System.Drawing.Size(25, 32)
        Me.ButtonNYIL_L.TabIndex = 18
        Me.ButtonNYIL_L.UseVisualStyleBackColor = True
        '
        'ButtonNYIL_F
        '
        Me.ButtonNYIL_F.BackgroundImage = My.Resources.Resources.NYIL_F
        Me.ButtonNYIL_F.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNYIL_F.Enabled = False
        Me.ButtonNYIL_F.Location = New System.Drawing.Point(687, 77)
        Me.ButtonNYIL_F.Name = "ButtonNYIL_F"
        Me.ButtonNYIL_F.Size = New System.Drawing.Size(25, 32)
        Me.ButtonNYIL_F.TabIndex = 17
        Me.ButtonNYIL_F.UseVisualStyleBackColor = True
        '
        'ButtonNYIL_B
        '
        Me.ButtonNYIL_B.BackgroundImage = My.Resources.Resources.NYIL_B
        Me.ButtonNYIL_B.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNYIL_B.Enabled = False
        Me.ButtonNYIL_B.Location = New System.Drawing.Point(787, 6)
        Me.ButtonNYIL_B.Name = "ButtonNYIL_B"
        Me.ButtonNYIL_B.Size = New System.Drawing.Size(32, 25)
        Me.ButtonNYIL_B.TabIndex = 16
        Me.ButtonNYIL_B.UseVisualStyleBackColor = True
        '
        'ButtonNYIL_J
        '
        Me.ButtonNYIL_J.BackgroundImage = My.Resources.Resources.NYIL_J
        Me.ButtonNYIL_J.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonNYIL_J.Enabled = False
        Me.ButtonNYIL_J.Location = New System.Drawing.Point(825, 6)
        Me.ButtonNYIL_J.Name = "ButtonNYIL_J"
        Me.ButtonNYIL_J.Size = New System.Drawing.Size(32, 25)
        Me.ButtonNYIL_J.TabIndex = 15
        Me.ButtonNYIL_J.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Silver
        Me.PictureBox1.Location = New System.Drawing.Point(715, 34)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(640, 640)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'Button15
        '
        Me.Button15.BackgroundImage = CType(resources.GetObject("Button15.BackgroundImage"), System.Drawing.Image)
        Me.Button15.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button15.Location = New System.Drawing.Point(1324, 2)
        Me.Button15.Margin = New System.Windows.Forms.Padding(4)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(25, 25)
        Me.Button15.TabIndex = 60
        Me.Button15.UseVisualStyleBackColor = True
        '
        'WebBING
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1376, 709)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.ButtonNYIL_L)
        Me.Controls.Add(Me.ButtonNYIL_F)
        Me.Controls.Add(Me.ButtonNYIL_B)
        Me.Controls.Add(Me.ButtonNYIL_J)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.LabelKepszorzo)
        Me.Controls.Add(Me.LabelGETP_1)
        Me.Controls.Add(Me.LabelGETP_0)
        Me.Controls.Add(Me.LabelFOLDER)
        Me.Controls.Add(Me.LabelLINK)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.WebBrowserBING)
        Me.Name = "WebBING"
        Me.Text = "BING MAPS Kép -> Raszter kép"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WebBrowserBING As WebBrowser
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents LabelLINK As Label
    Friend WithEvents LabelFOLDER As Label
    Friend WithEvents LabelGETP_0 As Label
    Friend WithEvents LabelGETP_1 As Label
    Friend WithEvents LabelKepszorzo As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Button4 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ButtonNYIL_J As Button
    Friend WithEvents ButtonNYIL_B As Button
    Friend WithEvents ButtonNYIL_F As Button
    Friend WithEvents ButtonNYIL_L As Button
    Friend WithEvents Button15 As Button
End Class
