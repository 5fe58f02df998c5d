<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 出席データ読込
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(出席データ読込))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.resvdata1 = New System.Windows.Forms.TextBox
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Bstart = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.Bend = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.resvdata2 = New System.Windows.Forms.TextBox
        Me.resvdata3 = New System.Windows.Forms.TextBox
        Me.resvdata4 = New System.Windows.Forms.TextBox
        Me.resvdata5 = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Gno = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.fkamoku = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.bdatacl = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'resvdata1
        '
        Me.resvdata1.Location = New System.Drawing.Point(27, 132)
        Me.resvdata1.Name = "resvdata1"
        Me.resvdata1.ReadOnly = True
        Me.resvdata1.Size = New System.Drawing.Size(175, 21)
        Me.resvdata1.TabIndex = 1
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 38400
        Me.SerialPort1.Parity = System.IO.Ports.Parity.[Even]
        '
        'Bstart
        '
        Me.Bstart.Location = New System.Drawing.Point(155, 74)
        Me.Bstart.Name = "Bstart"
        Me.Bstart.Size = New System.Drawing.Size(47, 25)
        Me.Bstart.TabIndex = 4
        Me.Bstart.Text = "開始"
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'Bend
        '
        Me.Bend.Location = New System.Drawing.Point(155, 242)
        Me.Bend.Name = "Bend"
        Me.Bend.Size = New System.Drawing.Size(47, 23)
        Me.Bend.TabIndex = 6
        Me.Bend.Text = "終了"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(76, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 21)
        Me.Label1.Text = "出席カード受付"
        '
        'resvdata2
        '
        Me.resvdata2.Location = New System.Drawing.Point(27, 152)
        Me.resvdata2.Name = "resvdata2"
        Me.resvdata2.ReadOnly = True
        Me.resvdata2.Size = New System.Drawing.Size(175, 21)
        Me.resvdata2.TabIndex = 26
        '
        'resvdata3
        '
        Me.resvdata3.Location = New System.Drawing.Point(27, 172)
        Me.resvdata3.Name = "resvdata3"
        Me.resvdata3.ReadOnly = True
        Me.resvdata3.Size = New System.Drawing.Size(175, 21)
        Me.resvdata3.TabIndex = 27
        '
        'resvdata4
        '
        Me.resvdata4.Location = New System.Drawing.Point(27, 192)
        Me.resvdata4.Name = "resvdata4"
        Me.resvdata4.ReadOnly = True
        Me.resvdata4.Size = New System.Drawing.Size(175, 21)
        Me.resvdata4.TabIndex = 28
        '
        'resvdata5
        '
        Me.resvdata5.Location = New System.Drawing.Point(27, 212)
        Me.resvdata5.Name = "resvdata5"
        Me.resvdata5.ReadOnly = True
        Me.resvdata5.Size = New System.Drawing.Size(175, 21)
        Me.resvdata5.TabIndex = 29
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(27, 74)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(24, 21)
        Me.TextBox1.TabIndex = 31
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(58, 74)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 21)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(58, 74)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(28, 21)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.Visible = False
        '
        'Gno
        '
        Me.Gno.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Gno.Location = New System.Drawing.Point(69, 105)
        Me.Gno.MaxLength = 20
        Me.Gno.Name = "Gno"
        Me.Gno.Size = New System.Drawing.Size(80, 23)
        Me.Gno.TabIndex = 33
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(27, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 22)
        Me.Label2.Text = "手動 "
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(155, 105)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(47, 21)
        Me.Button1.TabIndex = 35
        Me.Button1.Text = "追加"
        '
        'fkamoku
        '
        Me.fkamoku.Location = New System.Drawing.Point(69, 39)
        Me.fkamoku.Name = "fkamoku"
        Me.fkamoku.Size = New System.Drawing.Size(132, 22)
        Me.fkamoku.TabIndex = 36
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(27, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 22)
        Me.Label3.Text = "科目"
        '
        'bdatacl
        '
        Me.bdatacl.Location = New System.Drawing.Point(102, 242)
        Me.bdatacl.Name = "bdatacl"
        Me.bdatacl.Size = New System.Drawing.Size(47, 23)
        Me.bdatacl.TabIndex = 37
        Me.bdatacl.Text = "クリア"
        '
        '出席データ読込
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.bdatacl)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.fkamoku)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Gno)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.resvdata5)
        Me.Controls.Add(Me.resvdata4)
        Me.Controls.Add(Me.resvdata3)
        Me.Controls.Add(Me.resvdata2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Bend)
        Me.Controls.Add(Me.Bstart)
        Me.Controls.Add(Me.resvdata1)
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "出席データ読込"
        Me.Text = "出席データ読込"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents resvdata1 As System.Windows.Forms.TextBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Bstart As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Bend As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents resvdata2 As System.Windows.Forms.TextBox
    Friend WithEvents resvdata3 As System.Windows.Forms.TextBox
    Friend WithEvents resvdata4 As System.Windows.Forms.TextBox
    Friend WithEvents resvdata5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Gno As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents fkamoku As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents bdatacl As System.Windows.Forms.Button

End Class
